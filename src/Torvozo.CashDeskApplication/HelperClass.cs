/*
 * Static helpers for the cash desk windows. They turn numpad key presses into edited number or
 * text strings, and they build paged action pad panels from XML templates, giving one free button
 * to each object view. They also map product and payment operation views to display operations,
 * run the receipt delivery and e-mail dialogs, and dispatch button presses to any window manager
 * object passed in, reaching its Cursor property and its DoAction and GetActionInfo methods by
 * reflection. Several static collections are shared by every caller: templates and free-button
 * counts cached per action pad role or per XML string, controls captured while a panel loads, and
 * attribute values remembered between transactions. Generated panels are named with a common
 * prefix plus a page index, which lets switch buttons point to neighbouring pages and lets each
 * rebuild find and dispose the old ones.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using CrystalDecisions.CrystalReports.Engine;
using DevExpress.Utils;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.CRMApplication;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;


namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Every member is static, so the caches and remembered values below live for the whole process
    /// and are seen by every window that calls in. None of the shared dictionaries and lists is
    /// locked, and most methods touch WinForms controls, which belong to the thread that created
    /// them.
    /// </summary>
    internal static class HelperClass
    {
        #region Finding a message in Localization

        // The localization domain of this executable
        private const int _cLocalizationDomain = 10;

        // Number of shift objects per page
        internal const int _cShiftObjectsPageNumber = 10;

        // Convenient method to retrieve a string from a localization file and a number
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The text is looked up by this executable's domain number and the enum member's
            // integer value, so the declaration order of LocalizationEnum decides which message
            // each member returns.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        // Definition of localization numbers
        private enum LocalizationEnum
        {
            // Generic
            InvoiceSingularText,
            /// <summary>
            /// Members take implicit values from 0 in declaration order, and FindMessage passes
            /// that value as the message number: InvoiceSingularText is 0, this member 1,
            /// ProfileCompany 12 and ReceiptEMailHeader 24. Inserting, removing or reordering a
            /// member shifts the number of every later member.
            /// </summary>
            InvoiceGlossaryDefinition,
            TransactionSingularText,
            TransactionPluralText,
            TransactionGlossaryDefinition,
            ShiftTransactionSingularText,
            ShiftTransactionPluralText,
            ShiftTransactionGlossaryDefinition,
            SaleSingularText,
            ShiftSingularText,
            ShiftPluralText,
            ShiftGlossaryDefinition,

            // Configuration
            ProfileCompany,
            ProfileCashDesk,
            ProfileLocal,

            // Receipt
            ReceiptTitle,
            ReceiptDeliveryModeHeader,
            ReceiptDeliveryModeDefinition,
            ReceiptDeliveryModeNoReceipt,
            ReceiptDeliveryModeEMail,
            ReceiptDeliveryModePrint,
            ReceiptErrorPrinter,
            ReceiptErrorEMailConfiguration,
            ReceiptEMailDefinition,
            ReceiptEMailHeader,
        }

        #endregion

        #region E5 Numpad

        // Convenient readonly getter for Decimal char
        internal static char CharDecimal
        {
            // Each character getter parses its reference id again on every read through
            // GetCharFromReferenceId instead of storing the char. A check such as IsOKForNumbers
            // therefore parses once per getter it reads.
            get { return GetCharFromReferenceId("U+002E"); }
        }

        // Convenient readonly getter for Delete char
        internal static char CharDelete
        {
            get { return GetCharFromReferenceId("U+007F"); }
        }

        // Convenient readonly getter for Back Space char
        internal static char CharBackSpace
        {
            get { return GetCharFromReferenceId("U+0008"); }
        }

        // Convenient readonly getter for Clear char
        internal static char CharClear
        {
            get { return GetCharFromReferenceId("U+239A"); }
        }

        // Convenient readonly getter for Caps Lock char
        internal static char CharCapsLock
        {
            get { return GetCharFromReferenceId("U+21EA"); }
        }

        // Convenient method to retrieve now a char from a reference Id
        internal static char GetCharFromReferenceId(string referenceId)
        {
            // Null or empty ids give the zero char, the same value returned below for anything
            // that cannot be parsed.
            if (string.IsNullOrEmpty(referenceId))
            {
                return (char)0;
            }

            // Uppercasing lets a lowercase prefix such as "u+0041" match the "U+" test.
            // Hexadecimal parsing below accepts either case.
            referenceId = referenceId.ToUpper();

            if (referenceId.StartsWith("U+"))
            {
                // Keeps exactly the four characters after the prefix, so "U+0041" becomes "0041"
                // and any further characters are dropped. This Substring is outside the try, so an
                // id with fewer than four characters after "U+" throws ArgumentOutOfRangeException
                // to the caller.
                referenceId = referenceId.Substring("U+".Length, 4);
            }

            if (referenceId.Length == 4)
            {
                try
                {
                    // The four characters are parsed as hexadecimal and the code is converted to a
                    // char: "0041" is 0x41, that is 65, which gives 'A'. Non-hex text makes
                    // int.Parse throw, and the empty catch lets control fall through to the zero
                    // char at the end.
                    int value = int.Parse(referenceId, NumberStyles.HexNumber);
                    return Convert.ToChar(value);
                }
                catch
                {
                    // Nothing to do here
                }
            }
            else if (referenceId.Length == 1)
            {
                // A one-character id stands for itself, so "A" yields 'A' and "5" yields '5'.
                // Lengths other than 1 or 4 end at the zero char below.
                return Convert.ToChar(referenceId);
            }

            return (char)0;
        }

        // Convenient method to test OK for numbers or not
        internal static bool IsOKForNumbers(char c)
        {
            // Only these characters reach the number editor.
            return (Char.IsDigit(c)
                    || c == CharDecimal
                    || c == CharDelete
                    || c == CharBackSpace
                    || c == CharClear
                    || c == '-');
        }

        // Convenient method to retrieve now a string from a char and for numbers
        internal static string HandleCharForNumbers(char c, string currentValue, bool withSign, bool withConcat, int integralDigits, int fractionalDigits)
        {
            // Test c
            if (currentValue == null)
            {
                // Null in gives null out, and a character refused by IsOKForNumbers leaves the
                // value unchanged, so a caller can pass every key press here and just store the
                // result.
                return null;
            }

            // Test c
            if (!IsOKForNumbers(c))
            {
                return currentValue;
            }

            // Variable and constant definition
            string cPositive = NumberFormatInfo.CurrentInfo.PositiveSign;
            // The separators come from the current thread culture. The decimal key is turned into
            // that culture's separator instead of being inserted as itself, so the same keys give
            // "12,5" under a comma culture and "12.5" under a period culture.
            string cNegative = NumberFormatInfo.CurrentInfo.NegativeSign;
            string cDecimal = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator;
            string sign = string.Empty;
            // With signs enabled, a leading positive or negative sign is moved into sign and added
            // again when the string is rebuilt, so the digit logic below never sees it. Without
            // withSign, a leading sign simply stays in currentValue.
            if (withSign && currentValue.StartsWith(cPositive))
            {
                sign = cPositive;
                currentValue = currentValue.Remove(0, cPositive.Length);
            }
            else if (withSign && currentValue.StartsWith(cNegative))
            {
                sign = cNegative;
                currentValue = currentValue.Remove(0, cNegative.Length);
            }
            // Records that the separator was typed on this key press. A value ending in a bare
            // separator such as "12." keeps it only in that case; otherwise a trailing separator
            // with no digits after it is dropped, so deleting the 3 from "12.3" gives "12", not
            // "12.".
            bool containDecimal = false;

            // Manage pressed Char
            if (c == CharDecimal && currentValue.IndexOf(cDecimal) < 0)
            {
                // The separator is appended only when the value holds none yet.
                currentValue += cDecimal;
                containDecimal = true;
            }
            else if (c == CharDelete || c == CharBackSpace)
            {
                if (currentValue.Length > 0)
                {
                    // Backspace and Delete both remove the last character, so they act alike at
                    // the end of the string. An empty value becomes "0", which the leading-zero
                    // loop later strips to an empty result.
                    currentValue = currentValue.Substring(0, currentValue.Length - 1);
                }
                else
                {
                    currentValue = "0";
                }
            }
            else if (c == CharClear)
            {
                // Clear resets the value to "0". When no sign is kept, the leading-zero loop then
                // removes that zero, so Clear returns an empty string.
                currentValue = "0";
            }
            else if (c >= '0' && c <= '9')
            {
                // With withConcat the digit is appended; otherwise it replaces the whole value, so
                // "125" and '7' give "1257" or "7". The sign stripped above is kept either way.
                currentValue = withConcat ? currentValue + c : c.ToString();
            }
            else if (c == '-' && withSign)
            {
                // The minus key toggles the sign: no sign or a positive sign becomes negative, and
                // a negative sign becomes positive. Under a culture with "+" and "-", "-12" plus
                // '-' returns "+12". Without withSign the minus key changes nothing, but the value
                // still passes through the normalization below.
                if (sign.CompareTo(cPositive) == 0 || sign.CompareTo(string.Empty) == 0)
                {
                    sign = cNegative;
                }
                else if (withSign)
                {
                    sign = cPositive;
                }
            }

            // Variable and constant definition
            if (currentValue.CompareTo(cDecimal) == 0)
            {
                // A value that is only the separator, for example after the decimal key on an
                // empty value, is returned at once as the sign (when kept), "0" and the separator,
                // giving "0.".
                return (withSign ? sign : string.Empty) + "0" + cDecimal;
            }

            // Take just integral digits
            string integralPart = currentValue;
            // The integral part is everything before the first separator; with no separator it is
            // the whole value.
            if (currentValue.IndexOf(cDecimal) >= 0)
            {
                integralPart = currentValue.Substring(0, currentValue.IndexOf(cDecimal));
            }

            // integralDigits caps the integral part, keeping its leftmost digits: with a limit of
            // 3, "12345" becomes "123". A limit of 0 or less empties the integral part, which
            // makes the method return an empty string just below.
            if (integralDigits <= 0)
            {
                integralPart = string.Empty;
            }
            else if (integralPart.Length > integralDigits)
            {
                integralPart = integralPart.Substring(0, integralDigits);
            }

            // An empty integral part returns an empty string immediately and discards any
            // fractional digits. This happens when integralDigits is 0 or less and when the value
            // starts with the separator.
            if (integralPart.Length == 0)
            {
                return string.Empty;
            }

            // Take just fractional digits
            string decimalPart = string.Empty;
            // The fractional part is read after the last separator, and only when at least one
            // character follows it; the test LastIndexOf > 0 also ignores a separator at position
            // 0. Example: "12.34" has the separator at index 2, so the part is "34", while "12."
            // gives an empty part.
            if (currentValue.LastIndexOf(cDecimal) > 0
                && currentValue.LastIndexOf(cDecimal) < currentValue.Length - 1)
            {
                decimalPart = currentValue.Substring(currentValue.LastIndexOf(cDecimal) + cDecimal.Length, currentValue.Length - currentValue.LastIndexOf(cDecimal) - cDecimal.Length);
            }

            // Extra fractional digits are cut off, not rounded: with 2 allowed, typing 5 after
            // "12.34" gives "12.345", which is cut back to "12.34", so the key has no visible
            // effect. A limit of 0 or less drops every fractional digit, and below it also drops
            // the separator.
            if (fractionalDigits <= 0)
            {
                decimalPart = string.Empty;
            }
            else if (decimalPart.Length > fractionalDigits)
            {
                decimalPart = decimalPart.Substring(0, fractionalDigits);
            }

            // Recompose the number string
            currentValue = (withSign ? sign : string.Empty)
                            + integralPart;

            // The separator is written back only when fractions are allowed and either it was just
            // typed or digits follow it.
            if (fractionalDigits > 0
                && (containDecimal || decimalPart.Length > 0))
            {
                currentValue += cDecimal;
            }

            // Full trace with a period culture, no sign, withConcat on, 5 integral and 2
            // fractional digits: "12" plus the decimal key becomes "12." and is returned as "12.";
            // then '3' gives "12.3", split into "12" and "3" and rebuilt as "12.3"; then Backspace
            // gives "12.", which is rebuilt as "12".
            currentValue += decimalPart;

            // Strips leading zeros from the rebuilt string, so "07" becomes "7" and a lone "0"
            // becomes empty. When a sign was written in front, the string starts with the sign and
            // no zero is removed.
            while (currentValue.StartsWith("0"))
            {
                currentValue = currentValue.Remove(0, 1);
            }

            // A value whose integral zero was stripped, such as "0.5" turning into ".5", gets one
            // "0" put back in front and is returned as "0.5".
            if (currentValue.StartsWith(cDecimal))
            {
                currentValue = currentValue.Insert(0, "0");
            }

            // Returns the number string
            return currentValue;
        }

        // Convenient method to test OK for strings or not
        internal static bool IsOKForStrings(char c)
        {
            // Letters, digits, punctuation, white space, symbols (CharClear among them),
            // CharDelete and CharBackSpace are accepted.
            return (Char.IsLetterOrDigit(c)
                    || Char.IsPunctuation(c)
                    || Char.IsWhiteSpace(c)
                    || Char.IsSymbol(c)
                    || c == CharDelete
                    || c == CharBackSpace);
        }

        // Convenient method to retrieve now a string from a char and for strings
        internal static string HandleCharForStrings(char c, string currentValue, bool withConcat)
        {
            // Test c
            if (currentValue == null)
            {
                // Same contract as the number handler: null gives null, and a character refused by
                // IsOKForStrings returns the value unchanged.
                return null;
            }

            // Test c
            if (!IsOKForStrings(c))
            {
                return currentValue;
            }

            // Manage pressed Char
            if (c == CharDecimal)
            {
                // The decimal key inserts the current culture's decimal separator instead of the
                // key's own char, appended or replacing the value according to withConcat.
                currentValue = withConcat ? currentValue + NumberFormatInfo.CurrentInfo.NumberDecimalSeparator : NumberFormatInfo.CurrentInfo.NumberDecimalSeparator;
            }
            else if (c == CharDelete || c == CharBackSpace)
            {
                // Backspace and Delete remove the last character; an empty value stays empty.
                if (currentValue.Length > 0)
                {
                    currentValue = currentValue.Substring(0, currentValue.Length - 1);
                }
                else
                {
                    currentValue = string.Empty;
                }
            }
            else if (c == CharClear)
            {
                // Clear empties the value. Unlike the number handler, no "0" placeholder is used.
                currentValue = string.Empty;
            }
            else
            {
                // Every other accepted character (letters, digits, punctuation, white space or
                // symbols) is appended when withConcat is set, or replaces the whole value
                // otherwise: "Ab" with 'c' gives "Abc" or "c".
                currentValue = withConcat ? currentValue + c : c.ToString();
            }

            // Returns the string
            return currentValue;
        }

        // Convenient method to retrieve the Keys instead of char
        internal static Keys GetKeysFromChar(char c)
        {
            // Three mappings are tried in order, and the first that works is returned. The first
            // is the char's own text as a Keys member, the second is "NumPad" followed by the char
            // (so '7' is tried as "NumPad7"), and the last covers the special numpad chars.
            // Anything else gives Keys.None. Which of the first two attempts succeeds for a given
            // char is decided by EnumHelper.EnumTryParse.
            Keys keys;

            // It might be OK with Numbers and Letters keys, with also Numpad Numbers keys
            if (EnumHelper.EnumTryParse<Keys>(c.ToString(), out keys))
            {
                return keys;
            }
            else if (EnumHelper.EnumTryParse<Keys>("NumPad" + c.ToString(), out keys))
            {
                return keys;
            }
            else if (c == CharDecimal)
            {
                // The special chars are reached only when neither parse above succeeded for the
                // char's text.
                return Keys.Decimal;
            }
            else if (c == CharDelete)
            {
                return Keys.Delete;
            }
            else if (c == CharBackSpace)
            {
                return Keys.Back;
            }
            else if (c == CharClear)
            {
                return Keys.Clear;
            }

            // Done
            return Keys.None;
        }
        #endregion


        #region E5 Generation of ActionPad

        // These fields are shared among all instances, so be conscious of their usage

        private static readonly Dictionary<ActionPadRoleEnum, string> _loadedXmlStrings = new Dictionary<ActionPadRoleEnum, string>();

        /// <summary>
        /// These caches fill on first use and nothing in this class ever empties them. The string
        /// cache above keeps the raw template text per role, including a null entry for a role the
        /// service has no action pad for, so the service is asked only once per role. This one
        /// holds the parsed document per role, and the next holds each template's count of free
        /// buttons.
        /// </summary>
        private static readonly Dictionary<ActionPadRoleEnum, XmlDocument> _loadedXmlDocuments = new Dictionary<ActionPadRoleEnum, XmlDocument>();

        private static readonly Dictionary<ActionPadRoleEnum, int> _calculatedButtonsNumber = new Dictionary<ActionPadRoleEnum, int>();

        /// <summary>
        /// Keyed by the entire XML text, so callers passing identical strings share one
        /// XmlDocument. That same document object is edited in place each time a panel is built
        /// from it.
        /// </summary>
        private static readonly Dictionary<string, XmlDocument> _loadedXmlDocumentsFromXmlString = new Dictionary<string, XmlDocument>();

        // Constant for tag of auto generated panel
        internal const string _cAutoGeneratedTag = "HelperClassAutoGeneratedActionPad";

        // Action Pad types definition
        internal enum ActionPadTypeToComputeEnum
        {
            /// <summary>
            /// Only the four size members are handled by the role-based ComputesActionPad overload.
            /// BibCustomSet and BibSet match no case there, so that overload clears the generated
            /// panels and returns without building new ones.
            /// </summary>
            BigSizeActionPad,
            MediumSizeActionPad,
            SmallSizeActionPad,
            SmallSizeActionPadWithNumPad,
            BibCustomSet,
            BibSet,
        }

        // Main entry point for computing of action pad panels embedding xml string (in the input parameter) for shift's tours
        internal static void ComputesActionPad(Torvozo.Services.LoginView login, string xmlString, BaseView[] baseViews, ActionPad actionPad)
        {
            // Test
            if (actionPad == null)
            {
                // Without a pad or XML the method returns before clearing, so the generated panels
                // already in the pad stay.
                return;
            }

            // Test
            if (string.IsNullOrEmpty(xmlString))
            {
                return;
            }

            // Clear the action pad from the panels bypassing
            ClearAutoGeneratedActionPadPanels(actionPad);

            // Each distinct XML string is parsed once, with XmlResolver set to null so loading
            // does not resolve external references, and is then reused from the cache.
            XmlDocument doc = null;
            if (!_loadedXmlDocumentsFromXmlString.ContainsKey(xmlString))
            {
                doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(xmlString);
                _loadedXmlDocumentsFromXmlString[xmlString] = doc;
            }

            // Freeing the action pad from the old generated panels
            ActionPadPanel panel = AddActionPadPanelFromXmlDocument(login, actionPad, _loadedXmlDocumentsFromXmlString[xmlString], 0, baseViews, 0, ActionPadActionEnum.None, false);

            // Show it if not null
            if (panel != null)
            {
                // This overload always builds a single page at index 0, with no selected action
                // and no switch-to-start tag. Views beyond the template's free buttons get no
                // button.
                actionPad.SwitchPanel(panel);
            }
        }

        // Main entry point for computing of action pad panels embedding xml type for shift's tours
        internal static void ComputesActionPad(Torvozo.Services.LoginView login, ActionPadTypeToComputeEnum actionPadTypeToCompute, BaseView[] baseViews, ActionPadActionEnum selectActionId, ActionPad actionPad, bool useActionPadWithHome)
        {
            // Test actionPad
            if (actionPad == null)
            {
                return;
            }

            // Test object views
            if (baseViews == null)
            {
                // A null view array is treated as empty. The capacity test below is then always
                // true, so a single page is built and its free buttons keep their template
                // content.
                baseViews = new BaseView[0];
            }

            // Clear the action pad from the panels bypassing
            ClearAutoGeneratedActionPadPanels(actionPad);

            // Find panel name
            ActionPadRoleEnum panelRole = ActionPadRoleEnum.None;
            // Maps the requested size and the home flag to the role of a single-page template;
            // each size has a plain and a WithHome variant.
            switch (actionPadTypeToCompute)
            {
                case ActionPadTypeToComputeEnum.BigSizeActionPad:
                    panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourBigSizeActionPadWithHome : ActionPadRoleEnum.ShiftTourBigSizeActionPad;
                    break;

                case ActionPadTypeToComputeEnum.MediumSizeActionPad:
                    panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithHome : ActionPadRoleEnum.ShiftTourMediumSizeActionPad;
                    break;

                case ActionPadTypeToComputeEnum.SmallSizeActionPad:
                    panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPad;
                    break;

                case ActionPadTypeToComputeEnum.SmallSizeActionPadWithNumPad:
                    panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithNumPadWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithNumPad;
                    break;
            }

            // Load panel for start
            if (panelRole == ActionPadRoleEnum.None)
            {
                return;
            }

            // Get xml document for panel. If null, return
            int buttonsWithoutActions;
            // The role's template is fetched and its free buttons are counted. A missing template,
            // or one with no "actionid;none;" tags, gives null and ends the call after the
            // generated panels have already been cleared.
            XmlDocument doc = GetXmlDocument(login, panelRole, out buttonsWithoutActions);
            if (doc == null)
            {
                return;
            }

            // Can it accept all the object views? if so, load it immediatly
            if (buttonsWithoutActions >= baseViews.Length)
            {
                // Freeing the action pad from the old generated panels
                ActionPadPanel panel = AddActionPadPanelFromXmlDocument(login, actionPad, doc, 0, baseViews, 0, selectActionId, useActionPadWithHome);

                // Show it if not null
                if (panel != null)
                {
                    // This is the case where everything fits on one page: with 12 free buttons and
                    // at most 12 views, one panel at index 0 is built and shown, and the paging
                    // loop is skipped.
                    actionPad.SwitchPanel(panel);
                }

                // No need for the other generations
                return;
            }

            // Begin the recursion
            ActionPadPanel startPanel = null;
            // Paging state: objectsNextIndex is the first view not yet placed, and panelIndex is
            // the page being built. It starts at -1 so the first pass uses page 0.
            int objectsNextIndex = 0;
            int panelIndex = -1;
            // Each pass builds one page and advances by that page's free-button count, until every
            // view has a slot. Example with 25 views and capacities single 12, partial 10,
            // favorite 9, complete 8: page 0 takes views 0-9; page 1 tries favorite (10+9=19 < 25)
            // and uses complete for views 10-17; page 2 tries favorite (18+9=27, not < 25) and
            // takes views 18-24.
            while (objectsNextIndex < baseViews.Length)
            {
                panelIndex++;

                // Find next panel
                panelRole = ActionPadRoleEnum.None;
                // Page 0 always uses the PartialFavoriteTable role of the chosen size, whatever
                // the number of views.
                if (panelIndex == 0)
                {
                    switch (actionPadTypeToCompute)
                    {
                        case ActionPadTypeToComputeEnum.BigSizeActionPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourBigSizeActionPadWithPartialFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourBigSizeActionPadWithPartialFavoriteTable;
                            break;

                        case ActionPadTypeToComputeEnum.MediumSizeActionPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithPartialFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithPartialFavoriteTable;
                            break;

                        case ActionPadTypeToComputeEnum.SmallSizeActionPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithPartialFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithPartialFavoriteTable;
                            break;

                        case ActionPadTypeToComputeEnum.SmallSizeActionPadWithNumPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithPartialFavoriteTableAndNumPadWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithPartialFavoriteTableAndNumPad;
                            break;
                    }
                }
                else
                {
                    // Every later page starts from the FavoriteTable role, whose capacity decides
                    // below whether views would still remain after it.
                    switch (actionPadTypeToCompute)
                    {
                        case ActionPadTypeToComputeEnum.BigSizeActionPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourBigSizeActionPadWithFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourBigSizeActionPadWithFavoriteTable;
                            break;

                        case ActionPadTypeToComputeEnum.MediumSizeActionPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithFavoriteTable;
                            break;

                        case ActionPadTypeToComputeEnum.SmallSizeActionPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithFavoriteTable;
                            break;

                        case ActionPadTypeToComputeEnum.SmallSizeActionPadWithNumPad:
                            panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithFavoriteTableAndNumPadWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithFavoriteTableAndNumPad;
                            break;
                    }

                    // Load option
                    if (panelRole == ActionPadRoleEnum.None)
                    {
                        // An unmapped type ends the build here. Pages already added stay in the
                        // pad, but none of them is switched to.
                        return;
                    }

                    // Get option for panel
                    GetXmlDocument(login, panelRole, out buttonsWithoutActions);

                    // Find next panel with subtour intervention, if any
                    if (objectsNextIndex + buttonsWithoutActions < baseViews.Length)
                    {
                        // Find next panel
                        panelRole = ActionPadRoleEnum.None;
                        // More views remain than this page can take, so it switches to the
                        // CompleteFavoriteTable role. Only the page that takes the last views
                        // keeps the FavoriteTable role. The count used to advance is read again
                        // below from whichever role was chosen.
                        switch (actionPadTypeToCompute)
                        {
                            case ActionPadTypeToComputeEnum.BigSizeActionPad:
                                panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourBigSizeActionPadWithCompleteFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourBigSizeActionPadWithCompleteFavoriteTable;
                                break;

                            case ActionPadTypeToComputeEnum.MediumSizeActionPad:
                                panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithCompleteFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithCompleteFavoriteTable;
                                break;

                            case ActionPadTypeToComputeEnum.SmallSizeActionPad:
                                panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithCompleteFavoriteTableWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithCompleteFavoriteTable;
                                break;

                            case ActionPadTypeToComputeEnum.SmallSizeActionPadWithNumPad:
                                panelRole = useActionPadWithHome ? ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithCompleteFavoriteTableAndNumPadWithHome : ActionPadRoleEnum.ShiftTourSmallSizeActionPadWithCompleteFavoriteTableAndNumPad;
                                break;
                        }
                    }
                }

                // Load option
                if (panelRole == ActionPadRoleEnum.None)
                {
                    return;
                }

                // Get xml document for panel. If null, return
                doc = GetXmlDocument(login, panelRole, out buttonsWithoutActions);
                // A zero count stops here. Without this check objectsNextIndex would never grow
                // and the loop would not end.
                if (doc == null || buttonsWithoutActions == 0)
                {
                    return;
                }

                // Recursion
                ActionPadPanel panel = AddActionPadPanelFromXmlDocument(login, actionPad, doc, panelIndex, baseViews, objectsNextIndex, selectActionId, useActionPadWithHome);

                // Define the start panel once for all
                if (startPanel == null)
                {
                    // The first page built, index 0, is remembered and shown at the end, so the
                    // user starts on the first views even though later pages were added after it.
                    startPanel = panel;
                }

                // New next index
                objectsNextIndex += buttonsWithoutActions;
            }

            // Begins with the first generated panel
            if (startPanel != null)
            {
                actionPad.SwitchPanel(startPanel);
            }
        }

        // Convenient method too return XmlDocument from ActionPadRoleEnum and number of buttons in control file
        private static XmlDocument GetXmlDocument(Torvozo.Services.LoginView login, ActionPadRoleEnum actionPadRole, out int buttonsWithoutActions)
        {
            // Variable definition
            buttonsWithoutActions = 0;

            // Fast path: when both the parsed document and its count are cached, no service call
            // and no parsing happens.
            if (_loadedXmlDocuments.ContainsKey(actionPadRole) && _calculatedButtonsNumber.ContainsKey(actionPadRole))
            {
                buttonsWithoutActions = _calculatedButtonsNumber[actionPadRole];
                return _loadedXmlDocuments[actionPadRole];
            }

            // The raw text is fetched from the service only the first time a role is requested. A
            // String medium carries the XML itself; any other medium is read as a file path with
            // File.ReadAllText, and its IO exceptions are not caught here.
            if (!_loadedXmlStrings.ContainsKey(actionPadRole))
            {
                ActionPadView view = ActionPadServiceManager.MyInstance.GetMainActionPad(login, actionPadRole);
                if (view != null)
                {
                    if (view.XmlMedium == XmlMediumEnum.String)
                    {
                        _loadedXmlStrings[actionPadRole] = view.Value;
                    }
                    else
                    {
                        _loadedXmlStrings[actionPadRole] = File.ReadAllText(view.Value);
                    }
                }
                else
                {
                    // The null entry records that the service returned no action pad for this
                    // role, so later calls return null without asking again.
                    _loadedXmlStrings[actionPadRole] = null;
                }
            }

            // Load from value
            string value = _loadedXmlStrings[actionPadRole];
            if (string.IsNullOrEmpty(value))
            {
                return null;
            }

            // Number of buttons in panel
            if (!_calculatedButtonsNumber.ContainsKey(actionPadRole))
            {
                // Free buttons are counted as occurrences of the tag prefix in the raw text,
                // before any parsing, and the count is cached once per role.
                _calculatedButtonsNumber[actionPadRole] = CountStringOccurences("actionid;none;", value);
            }

            // A template with no free buttons gives null and leaves the out count at 0. Both
            // callers use that to stop.
            if (_calculatedButtonsNumber[actionPadRole] == 0)
            {
                return null;
            }

            // Fix output parameter
            buttonsWithoutActions = _calculatedButtonsNumber[actionPadRole];

            if (_loadedXmlDocuments.ContainsKey(actionPadRole))
            {
                return _loadedXmlDocuments[actionPadRole];
            }

            // Each role's text is parsed once with external resolution off and then cached.
            // Callers receive the shared instance, which AddActionPadPanelFromXmlDocument renames
            // in place before each load.
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(value);
            _loadedXmlDocuments[actionPadRole] = doc;
            return _loadedXmlDocuments[actionPadRole];
        }

        // Convenient method to return the number of occurences of a string in a source
        private static int CountStringOccurences(string stringToCount, string source)
        {
            // Removes each occurency of substring and gives the difference of lengths divided by substring length
            return (source.Length - source.Replace(stringToCount, string.Empty).Length) / stringToCount.Length;
        }

        // Convenient method that return an ActionPadPanel from XML precodified XmlDocument, BaseViews and ActionPadAction to select at start
        private static ActionPadPanel AddActionPadPanelFromXmlDocument(Torvozo.Services.LoginView login, ActionPad actionPad, XmlDocument document, int panelIndex, BaseView[] baseViews, int objectsStartIndex, ActionPadActionEnum selectActionId, bool addSwitchToMainAction)
        {
            // Add the xml string as a panel
            string panelXamlName = "HelperClassAutoGeneratedActionPad#" + panelIndex.ToString();
            // Generated panels are named with the common prefix plus the page index, for example
            // "HelperClassAutoGeneratedActionPad#2". A panel already present under that name is
            // reused; otherwise the template is loaded under that name.
            if (!actionPad.Controls.ContainsKey(panelXamlName))
            {
                // Before loading, the shared template is renamed in place: the start panel
                // attribute, the panel list entry and the panel's Name all get the generated name,
                // so LoadPanel creates a control that the lookup below can find. The indexers
                // expect a MyXaml root holding ActionPadContents and ActionPadPanel in the
                // TorvoZo.Windows.Forms namespace; if one is missing, an indexer returns null and
                // the call throws.
                document["MyXaml"]["ActionPadContents", "TorvoZo.Windows.Forms"].SetAttribute("StartPanel", panelXamlName);
                document["MyXaml"]["ActionPadContents", "TorvoZo.Windows.Forms"]["Panels"]["String"].InnerText = panelXamlName;
                document["MyXaml"]["ActionPadPanel", "TorvoZo.Windows.Forms"].SetAttribute("Name", "Definition", panelXamlName);
                actionPad.LoadPanel(document);
            }

            // Select button
            ActionPadPanel panel = (ActionPadPanel)actionPad.Controls[panelXamlName];
            // The cast expects the control loaded under that name to be an ActionPadPanel, which
            // is then made to fill the pad.
            panel.Dock = DockStyle.Fill;
            // Padding the tab index to (count / 10) + 1 digits makes the string keys sort in
            // numeric order: with 25 buttons the width is 3, so TabIndex 7 becomes "007" and sorts
            // before "012". The button name follows to separate equal tab indexes.
            string format = string.Empty.PadLeft((panel.Controls.Count / 10) + 1, '0');
            SortedList<string, ActionButton> buttons = new SortedList<string, ActionButton>(panel.Controls.Count);
            // The foreach casts every control in the panel to ActionButton, so a template panel is
            // expected to hold only buttons.
            foreach (ActionButton button in panel.Controls)
            {
                buttons.Add(button.TabIndex.ToString(format) + button.Name, button);
            }

            // Set the action id of this button
            int objectsNextIndex = objectsStartIndex;
            // Buttons are visited in tab order, so views are placed one per free button in tab
            // order, starting at objectsStartIndex.
            foreach (ActionButton button in buttons.Values)
            {
                // Update Localization
                UpdateLocalization(button);

                // Update only if not empty
                ActionInfoView[] infos = ActionPadServiceManager.MyInstance.GetActionInfos(login, button.ActionId, button.UserTagTable);
                // Buttons whose action id and tags give no action infos only get their localized
                // text and are otherwise left as the template made them.
                if (infos != null && infos.Length > 0)
                {
                    ActionPadActionEnum mainAction = ActionPadActionEnum.None;
                    // mainAction becomes the action of the first info that is None or
                    // SwitchActionPad. If there is none, it keeps the last info's action, which
                    // neither case below handles, so such a button is left unchanged.
                    foreach (ActionInfoView info in infos)
                    {
                        mainAction = info.Action;
                        if (mainAction == ActionPadActionEnum.None
                            || mainAction == ActionPadActionEnum.SwitchActionPad)
                        {
                            break;
                        }
                    }

                    // Set the action id
                    switch (mainAction)
                    {
                        case ActionPadActionEnum.None:
                            // A free button gets a view only while views remain. Once they run
                            // out, the remaining free buttons keep their template tags and text.
                            if (baseViews != null
                                && baseViews.Length > 0
                                && objectsNextIndex < baseViews.Length)
                            {
                                // The keys are copied into an array first so that entries can be
                                // removed while looping. Every tag starting with "actionid;none;"
                                // is dropped, so the button no longer counts as free.
                                string[] userTagKeys = new string[button.UserTagTable.Count];
                                button.UserTagTable.Keys.CopyTo(userTagKeys, 0);
                                foreach (string userTagKey in userTagKeys)
                                {
                                    if (userTagKey.StartsWith("actionid;none;"))
                                    {
                                        button.UserTagTable.Remove(userTagKey);
                                    }
                                }

                                BaseView baseView = baseViews[objectsNextIndex];

                                // The new tag key is "actionid;", the selected action in
                                // lowercase, ";0;" and a fresh GUID, with the view's Id as value.
                                // The GUID makes each key distinct, so Add does not collide with
                                // earlier tags. With the home flag, a second tag marked ";1;" adds
                                // the switch back to the shift-tour start panel.
                                button.UserTagTable.Add("actionid;" + selectActionId.ToString().ToLower() + ";0;" + Guid.NewGuid().ToString(), baseView.Id);
                                if (addSwitchToMainAction)
                                {
                                    // Yet another one to key for main, main again and new action
                                    button.UserTagTable.Add("actionid;" + ActionPadActionEnum.SwitchActionPadToShiftTourStartPanel.ToString().ToLower() + ";1;" + Guid.NewGuid().ToString(), string.Empty);
                                }

                                // The button shows the view's text and, when it has one, its
                                // image. Above and Before centre the image above or before the
                                // text; any other placement overlays the image at the top left.
                                button.Text = baseView.StringRepresentation;
                                if (baseView.Image != null)
                                {
                                    button.Image = baseView.Image;
                                    switch (baseView.ImagePlacement)
                                    {
                                        case ImagePlacementEnum.Above:
                                            button.ImageAlign = ContentAlignment.MiddleCenter;
                                            button.TextImageRelation = TextImageRelation.ImageAboveText;
                                            break;

                                        case ImagePlacementEnum.Before:
                                            button.ImageAlign = ContentAlignment.MiddleCenter;
                                            button.TextImageRelation = TextImageRelation.ImageBeforeText;
                                            break;

                                        default:
                                            button.ImageAlign = ContentAlignment.TopLeft;
                                            button.TextImageRelation = TextImageRelation.Overlay;
                                            break;
                                    }
                                }

                                // Next index
                                objectsNextIndex++;
                            }
                            break;

                        // Switch buttons are pointed at the neighbouring generated page. Every
                        // "actionid;switchactionpad;" tag gets the name of the previous page when
                        // the button's Left lies in the panel's left third, and of the next page
                        // otherwise. Example: in a 600-pixel panel on page 2, a button at Left 150
                        // (< 200) points to "#1" and one at Left 450 points to "#3".
                        case ActionPadActionEnum.SwitchActionPad:
                            string[] userTagKeysSwitch = new string[button.UserTagTable.Count];
                            button.UserTagTable.Keys.CopyTo(userTagKeysSwitch, 0);
                            foreach (string userTagKeySwitch in userTagKeysSwitch)
                            {
                                if (userTagKeySwitch.StartsWith("actionid;switchactionpad;"))
                                {
                                    string newPanelXamlName = "HelperClassAutoGeneratedActionPad#" + (button.Left < panel.Width / 3 ? panelIndex - 1 : panelIndex + 1).ToString();
                                    button.UserTagTable[userTagKeySwitch] = newPanelXamlName;
                                }
                            }
                            break;
                    }
                }
            }

            // Done
            return panel;
        }

        // Convenient method to clear the ActionPad from all auto generated panels
        private static void ClearAutoGeneratedActionPadPanels(ActionPad actionPad)
        {
            if (actionPad == null)
            {
                return;
            }

            // Copy controls to avoid concurrent modification of the controls collection
            if (actionPad.Controls.Count > 0)
            {
                // Works on a copy of Controls because removing from the live collection inside its
                // own foreach would break the enumeration. Only ActionPadPanels whose name has the
                // generated prefix are removed and disposed, so panels loaded through
                // LoadActionPadView stay.
                Control[] tempControls = new Control[actionPad.Controls.Count];
                actionPad.Controls.CopyTo(tempControls, 0);
                foreach (Control control in tempControls)
                {
                    if (control is ActionPadPanel && control.Name.StartsWith("HelperClassAutoGeneratedActionPad#"))
                    {
                        actionPad.Controls.Remove(control);
                        control.Dispose();
                    }
                }
            }
        }


        // Convenient method that clear all ActionPad panels
        internal static void ClearActionPad(ActionPad actionPad)
        {
            // Test actionPad
            if (actionPad == null)
            {
                return;
            }

            // Copy controls to avoid concurrent modification of the controls collection
            if (actionPad.Controls.Count > 0)
            {
                // Every control is copied before ClearAllPanels empties the pad, and each one is
                // then disposed from the copy, generated or not. None of these controls can be
                // used again after this call.
                Control[] tempControls = new Control[actionPad.Controls.Count];
                actionPad.Controls.CopyTo(tempControls, 0);
                actionPad.ClearAllPanels();
                foreach (Control control in tempControls)
                {
                    control.Dispose();
                }
            }
        }
        #endregion


        #region E5 Operations management

        // Convenient method to test an operation
        internal static bool ProductOperationIsValid(Torvozo.CashDeskServices.LoginView login, ShiftView shift, TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation)
        {
            ValidationView validation = TransactionServiceManager.MyInstance.ValidateProductOperation(login, shift, transaction, productOperation);
            // A null validation counts as valid; only an explicit false Value rejects the
            // operation.
            return ((validation == null) || (validation.Value == true));
        }

        // Convenient method that convert a ProductOperationView in an Operation
        internal static Operation ProductOperationViewToOperation(Context context, Torvozo.CashDeskServices.ProductOperationView productOperation)
        {
            // Test
            if (productOperation == null)
            {
                return null;
            }

            // Define Prices
            string unitPrice = null;
            string price = null;

            // Prices are formatted only when the operation has a unit price; otherwise both stay
            // null and reach the Operation as null. A null formatting result becomes an empty
            // string.
            if (productOperation.NoUnitPrice == false)
            {
                CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency(context.Login, productOperation.CurrencyId);
                unitPrice = CurrencyServiceManager.MyInstance.Format(productOperation.UnitPrice, currency);
                if (unitPrice == null)
                {
                    unitPrice = string.Empty;
                }

                // Refunds are shown with the amount negated: a refund of 10 is formatted from -10,
                // an issue of 10 from 10.
                if (productOperation.Type == ProductOperationTypeEnum.Issue)
                {
                    price = CurrencyServiceManager.MyInstance.Format(productOperation.Amount, currency);
                }
                else
                {
                    price = CurrencyServiceManager.MyInstance.Format(-productOperation.Amount, currency);
                }

                if (price == null)
                {
                    price = string.Empty;
                }
            }

            // Define OperationStatusEnum
            OperationStatusEnum status = OperationStatusEnum.None;
            // Issuing status maps to display status: Done gives Done, any status other than None
            // gives Partial, and None or a missing status leaves None.
            ProductOperationIssuingStatusView productOperationIssuingStatus = Torvozo.CashDeskServices.IssuingServiceManager.MyInstance.GetProductOperationIssuingStatus(context.Login, context.Shift, context.Transaction, productOperation);
            if (productOperationIssuingStatus != null)
            {
                if (productOperationIssuingStatus.Status == IssuingStatusEnum.Done)
                {
                    status = OperationStatusEnum.Done;
                }
                else if (productOperationIssuingStatus.Status != IssuingStatusEnum.None)
                {
                    status = OperationStatusEnum.Partial;
                }
            }

            // Define OperationTypeEnum
            OperationTypeEnum type = OperationTypeEnum.Issue;
            // An operation with a non-empty main operation id that differs from its own id is a
            // Command, and this test takes priority over Issue and Refund. Types other than Issue
            // and Refund keep the initial Issue.
            if ((productOperation.MainProductOperationId != null)
                && (productOperation.MainProductOperationId.Length > 0)
                && (productOperation.Id != productOperation.MainProductOperationId))
            {
                type = OperationTypeEnum.Command;
            }
            else if (productOperation.Type == ProductOperationTypeEnum.Issue)
            {
                type = OperationTypeEnum.Issue;
            }
            else if (productOperation.Type == ProductOperationTypeEnum.Refund)
            {
                type = OperationTypeEnum.Refund;
            }

            // Define productOperationType
            PresentationLayerProductTypeEnum productOperationType = PresentationLayerProductTypeEnum.None;
            // Card, Voucher and TransferableTicket products map to Card, Voucher and
            // TransferableVoucher. Any other product type, or a product that is not found, keeps
            // None.
            ProductView product = ProductOperationServiceManager.MyInstance.GetProduct(context.Login, productOperation.ProductId);
            if (product != null)
            {
                if (product.Type == ProductTypeEnum.Card)
                {
                    productOperationType = PresentationLayerProductTypeEnum.Card;
                }
                else if (product.Type == ProductTypeEnum.Voucher)
                {
                    productOperationType = PresentationLayerProductTypeEnum.Voucher;
                }
                else if (product.Type == ProductTypeEnum.TransferableTicket)
                {
                    productOperationType = PresentationLayerProductTypeEnum.TransferableVoucher;
                }
            }

            // Building the operation
            Operation operation = null;
            // While issuing is under way or done, the quantity column shows issued over ordered,
            // for example "2/5"; otherwise it shows only the ordered quantity, such as "5".
            if ((productOperationIssuingStatus != null) && (productOperationIssuingStatus.Status != IssuingStatusEnum.None))
            {
                operation = new Operation(productOperation.Id,
                                          type,
                                          productOperationType,
                                          context.Transaction.Id,
                                          status,
                                          productOperationIssuingStatus.IssuingQuantity.ToString() + "/" + productOperation.Quantity.ToString(),
                                          productOperation.StringRepresentation,
                                          unitPrice,
                                          price,
                                          productOperation);
            }
            else
            {
                operation = new Operation(productOperation.Id,
                                          type,
                                          productOperationType,
                                          context.Transaction.Id,
                                          status,
                                          productOperation.Quantity.ToString(),
                                          productOperation.StringRepresentation,
                                          unitPrice,
                                          price,
                                          productOperation);
            }

            // Overriding some fonts with code instead of XML file
            if (productOperation.OrderVoucher == true)
            {
                // Order vouchers get the italic underlined font on all four text columns, set in
                // code after the operation is built.
                operation.OperationData.Font = PresentationLayerHelper.cFont_Family10ItalicUnderline;
                operation.Price.Font = PresentationLayerHelper.cFont_Family10ItalicUnderline;
                operation.Quantity.Font = PresentationLayerHelper.cFont_Family10ItalicUnderline;
                operation.UnitPrice.Font = PresentationLayerHelper.cFont_Family10ItalicUnderline;
            }

            // Force Manual Feed
            operation.ForceManualFeed = productOperation.ForceManualFeed;

            // Definition of the issuing media
            operation.PreferredIssuingMediaType = PreferredIssuingMediaTypeEnum.None;
            // Issuing media types with no case here leave the preferred media at None.
            switch (productOperation.PreferredIssuingMediaType)
            {
                case IssuingMediaTypeEnum.Card:
                    operation.PreferredIssuingMediaType = PreferredIssuingMediaTypeEnum.Card;
                    break;

                case IssuingMediaTypeEnum.Voucher:
                    operation.PreferredIssuingMediaType = PreferredIssuingMediaTypeEnum.Voucher;
                    break;

                case IssuingMediaTypeEnum.TransferableVoucher:
                    operation.PreferredIssuingMediaType = PreferredIssuingMediaTypeEnum.TransferableVoucher;
                    break;
            }

            // Done
            return operation;
        }

        // Convenient method that convert a PaymentOperation in an Operation
        internal static Operation PaymentOperationViewToOperation(Torvozo.CashDeskServices.LoginView login, TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperationView)
        {
            Operation paymentOperation = null;
            if (paymentOperationView != null)
            {
                // Returns null when the view is null or its payment type cannot be found. The
                // amount is formatted in the payment type's currency and, unlike refunds, is never
                // negated.
                PaymentTypeView actualPaymentTypeView = PaymentOperationServiceManager.MyInstance.GetPaymentType(login, paymentOperationView.PaymentTypeId);
                if (actualPaymentTypeView != null)
                {
                    CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency(login, actualPaymentTypeView.CurrencyId);
                    string price = CurrencyServiceManager.MyInstance.Format(paymentOperationView.Amount, currency);
                    if (price == null)
                    {
                        price = string.Empty;
                    }

                    paymentOperation = new Operation(paymentOperationView.Id,
                                                     OperationTypeEnum.Payment,
                                                     PresentationLayerProductTypeEnum.None,
                                                     transaction.Id,
                                                     OperationStatusEnum.None,
                                                     string.Empty,
                                                     paymentOperationView.StringRepresentation,
                                                     string.Empty,
                                                     price,
                                                     paymentOperationView);
                }
            }
            return paymentOperation;
        }
        #endregion


        #region CRM Operations management

        // Convenient method to load an action pad view
        internal static List<Control> LoadActionPadView(ActionPadView actionPadView, ActionPad actionPad)
        {
            // this code line is intended to fix the action button reference to the template. 
            // having no reference on the action button for the user template fields causes problems in the cash desk user interface.
            // the following lines are used to get the action buttons from the template, store them in a list and add them to the action pad.
            actionPad.ControlAdded += ActionPad_ControlAdded;
            // _lastAddedControls is static and cleared on every call, and the method returns that
            // same list, so the result is valid only until the next call and callers that keep it
            // must copy it. The ControlAdded handler is attached only around LoadPanel, so the
            // controls added to the pad during that load are captured.
            _lastAddedControls.Clear();

            // A File medium passes the path straight to LoadPanel. A String medium with text is
            // parsed first, without an XML resolver. A null view, empty text or any other medium
            // loads nothing and returns an empty list.
            if (actionPadView != null && actionPadView.XmlMedium == XmlMediumEnum.File)
            {
                actionPad.LoadPanel(actionPadView.Value);
            }
            else if (actionPadView != null && actionPadView.XmlMedium == XmlMediumEnum.String && actionPadView.Value != null && actionPadView.Value.Length > 0)
            {
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(actionPadView.Value);
                actionPad.LoadPanel(doc);
            }

            actionPad.ControlAdded -= ActionPad_ControlAdded;

            // Each captured ActionPadPanel gets its buttons localized and their mnemonics removed,
            // is made to fill the pad, and keeps the view in Tag. SwitchActionPadTo later finds
            // loaded panels by comparing that Tag's Id.
            foreach (Control panel in _lastAddedControls)
            {
                if (panel is ActionPadPanel)
                {
                    foreach (Control panelControls in panel.Controls)
                    {
                        if (panelControls is ActionButton)
                        {
                            ActionButton actionButton = ((ActionButton)panelControls);
                            UpdateLocalization(actionButton);
                            RemoveMnemonic(actionButton);
                        }
                    }
                    panel.Dock = DockStyle.Fill;
                    panel.Tag = actionPadView;
                }
            }
            return _lastAddedControls;
        }

        // Convenient method to retrieve last added controls
        private static List<Control> _lastAddedControls = new List<Control>();

        // Convenient event handler
        private static void ActionPad_ControlAdded(object sender, ControlEventArgs e)
        {
            // Runs only while subscribed inside LoadActionPadView. It records the pad's direct
            // children, which is why panels, not their buttons, land in the list.
            _lastAddedControls.Add(e.Control);
        }


        // Convenient method to remove mnemonics, otherwise a character with a '&' before will not be selectable 
        internal static void RemoveMnemonic(ActionButton button)
        {
            // Runs only when mnemonics are on and the text has an ampersand. It turns mnemonics
            // off and doubles every '&', so "Fish & Chips" becomes "Fish && Chips". With
            // UseMnemonic now false, a second call leaves the text alone, so repeated refreshes do
            // not keep doubling it.
            if (button.UseMnemonic && button.Text.IndexOf('&') >= 0)
            {
                button.UseMnemonic = false;
                button.Text = button.Text.Replace("&", "&&");
            }
        }


        // Convenient method to update Localization
        private static void UpdateLocalization(ActionButton button)
        {
            // Update localization of text
            string key = "localizedtext;" + LocalizedText.MyInstance.CurrentLocalizationCulture.ToString().ToLower();
            // The text comes from the user tag "localizedtext;" plus the current culture name in
            // lowercase, falling back to the Undefined culture's tag. An empty value counts as
            // missing, and when both tags are missing the button keeps its current text. The
            // tooltip follows the same rule with "localizedtooltip;" tags.
            string backupKey = "localizedtext;" + LocalizedCultureEnum.Undefined.ToString().ToLower();
            if (button.UserTagTable.ContainsKey(key) && !string.IsNullOrEmpty(button.UserTagTable[key]))
            {
                button.Text = button.UserTagTable[key];
            }
            else if (button.UserTagTable.ContainsKey(backupKey) && !string.IsNullOrEmpty(button.UserTagTable[backupKey]))
            {
                button.Text = button.UserTagTable[backupKey];
            }

            // Update localization of tooltip
            key = "localizedtooltip;" + LocalizedText.MyInstance.CurrentLocalizationCulture.ToString().ToLower();
            backupKey = "localizedtooltip;" + LocalizedCultureEnum.Undefined.ToString().ToLower();
            if (button.UserTagTable.ContainsKey(key) && !string.IsNullOrEmpty(button.UserTagTable[key]))
            {
                button.ToolTipText = button.UserTagTable[key];
            }
            else if (button.UserTagTable.ContainsKey(backupKey) && !string.IsNullOrEmpty(button.UserTagTable[backupKey]))
            {
                button.ToolTipText = button.UserTagTable[backupKey];
            }
        }
        #endregion


        #region E5 Window managers

        // Convenient method to show report as a secondary window
        internal static void ShowReportWindow(Context context, IWindowManager windowManager, ReportTypeEnum reportType, ReportDocument report)
        {
            // Test
            if (windowManager == null)
            {
                return;
            }

            // A missing owner or report returns without creating any window.
            if (report == null)
            {
                return;
            }

            // The viewer is created here and disposed when the window returns. The report belongs
            // to the caller and is not disposed; its summary title becomes the window header.
            using (ReportViewerControl viewerControl = new ReportViewerControl())
            {
                viewerControl.ReportDocument = report;
                // Touch support is added to the viewer only when the owner uses it, and the
                // matching check after the window returns removes it again.
                if (windowManager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(viewerControl);
                }

                using (ReportsWindowManager reportsWindowManager = new ReportsWindowManager(context, reportType))
                {
                    reportsWindowManager.ControlHeader = report.SummaryInfo.ReportTitle;

                    PresentationLayerHelper.ShowSecondaryWindow(windowManager,
                                                                new SecondaryWindowEventArgs(reportsWindowManager, viewerControl));
                }

                if (windowManager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Remove(viewerControl);
                }
            }
        }


        #endregion


        #region E5 Receipt management

        // Convenient definition for delivery mode of invoice reports
        internal enum InvoiceDeliveryModeEnum
        {
            /// <summary>
            /// None is what the selector returns for no delivery: no production mode, a cancelled
            /// dialog, the "no receipt" choice or a failed printer or e-mail check. Print and Email
            /// are the two modes HandleInvoice delivers.
            /// </summary>
            None,
            Print,
            Email,
            Nothing,
            Cancelled,
            Undefined,
        }

        // Conveniant readyonly fields for receipt images
        private static readonly Icon _iconInvoice = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Receipt");
        private static readonly Image _imgInvoice = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Receipt", 32, 32);


        // Convenient method to select the delivery mode of the invoice
        internal static InvoiceDeliveryModeEnum SelectInvoiceDeliveryMode(IWindowManager windowManagerOwner, InvoiceReportView invoiceReport)
        {
            // Test
            if (windowManagerOwner == null)
            {
                // A missing owner, a missing report or a None production mode returns None before
                // the cursor is changed.
                return InvoiceDeliveryModeEnum.None;
            }

            if (invoiceReport == null
                || invoiceReport.ProductionMode == InvoiceProductionModeEnum.None)
            {
                return InvoiceDeliveryModeEnum.None;
            }

            // Without confirmation, a single-mode report is delivered directly with no dialog.
            // EmailAndPrint without confirmation still reaches the dialog, offering both choices.
            if (invoiceReport.WithConfirmation == false
                && invoiceReport.ProductionMode == InvoiceProductionModeEnum.Print)
            {
                return InvoiceDeliveryModeEnum.Print;
            }

            if (invoiceReport.WithConfirmation == false
                && invoiceReport.ProductionMode == InvoiceProductionModeEnum.Email)
            {
                return InvoiceDeliveryModeEnum.Email;
            }

            List<ListItemView> listItems = new List<ListItemView>();
            ListItemView firstItem = null;
            // List order and default: with confirmation a "no receipt" item comes first and is
            // preselected, then Email when the mode includes it, then Print. Confirmation on with
            // EmailAndPrint gives none, email, print with none preselected; confirmation off with
            // EmailAndPrint gives email, print with email preselected.
            if (invoiceReport.WithConfirmation == true)
            {
                ListItemView noneItemView = new ListItemView(InvoiceProductionModeEnum.None.ToString(), FindMessage(LocalizationEnum.ReceiptDeliveryModeNoReceipt));
                listItems.Add(noneItemView);
                firstItem = noneItemView;
            }

            if (invoiceReport.ProductionMode == InvoiceProductionModeEnum.Email
                || invoiceReport.ProductionMode == InvoiceProductionModeEnum.EmailAndPrint)
            {
                ListItemView emailItemView = new ListItemView(InvoiceProductionModeEnum.Email.ToString(), FindMessage(LocalizationEnum.ReceiptDeliveryModeEMail));
                listItems.Add(emailItemView);
                if (firstItem == null)
                {
                    firstItem = emailItemView;
                }
            }

            if (invoiceReport.ProductionMode == InvoiceProductionModeEnum.Print
                || invoiceReport.ProductionMode == InvoiceProductionModeEnum.EmailAndPrint)
            {
                ListItemView printItemView = new ListItemView(InvoiceProductionModeEnum.Print.ToString(), FindMessage(LocalizationEnum.ReceiptDeliveryModePrint));
                listItems.Add(printItemView);
                if (firstItem == null)
                {
                    firstItem = printItemView;
                }
            }

            // Item Ids are InvoiceProductionModeEnum names, which is how the chosen item is mapped
            // back to a delivery mode after the dialog.
            ListAttributeTypeView listAttributeType = new ListAttributeTypeView();
            listAttributeType.DefaultValue = firstItem;
            listAttributeType.AttributeValueRestrictions = AttributeValueRestrictionsEnum.NotNull;
            listAttributeType.List = listItems.ToArray();

            Cursor backupCursor = windowManagerOwner.Cursor;
            // The wait cursor set here is restored only at the end of the method, after any error
            // message has been shown.
            windowManagerOwner.Cursor = Cursors.WaitCursor;
            InvoiceDeliveryModeEnum deliveryMode = InvoiceDeliveryModeEnum.None;

            using (SecondaryWindowManager windowManager = new SecondaryWindowManager())
            {
                windowManager.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Receipt");
                windowManager.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Receipt", 32, 32);
                windowManager.DefinitionText = FindMessage(LocalizationEnum.ReceiptDeliveryModeDefinition);
                windowManager.ControlHeader = FindMessage(LocalizationEnum.ReceiptDeliveryModeHeader) + LocalizedText.Colon;
                windowManager.TitleText = FindMessage(LocalizationEnum.ReceiptTitle);

                windowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
                using (IListDataControlManager myControlManager = Application.HelperClass.GetListAttributeTypeViewControlManager(listAttributeType))
                {
                    using (ControlListData controlData = new ControlListData(myControlManager))
                    {
                        PresentationLayerHelper.ShowSecondaryWindow(windowManagerOwner, new SecondaryWindowEventArgs(windowManager, controlData));
                        ListItem selectedAttribute = myControlManager.Value as ListItem;
                        // A choice counts only when the dialog closed with OK and an item was
                        // selected. Cancel, no selection or the "no receipt" item all give None.
                        if (windowManager.DialogResult == DialogResult.OK && selectedAttribute != null)
                        {
                            if (selectedAttribute.Id == InvoiceProductionModeEnum.Email.ToString())
                            {
                                deliveryMode = InvoiceDeliveryModeEnum.Email;
                            }
                            else if (selectedAttribute.Id == InvoiceProductionModeEnum.Print.ToString())
                            {
                                deliveryMode = InvoiceDeliveryModeEnum.Print;
                            }
                            else
                            {
                                deliveryMode = InvoiceDeliveryModeEnum.None;
                            }
                        }
                        else
                        {
                            deliveryMode = InvoiceDeliveryModeEnum.None;
                        }
                    }
                }

                // The icon and bitmap fetched for this window are disposed here, inside the using
                // block, before the window manager itself is disposed.
                windowManager.TitleIcon.Dispose();
                windowManager.DefinitionImage.Dispose();
            }


            // Test available printer
            string message = null;
            // The chosen delivery is checked before it is returned: Print needs at least one
            // installed printer, and Email needs a configuration with an SMTP server and a sender
            // address. A failed check shows an error box and changes the result to None.
            switch (deliveryMode)
            {
                case InvoiceDeliveryModeEnum.Print:
                    {
                        if (PrinterSettings.InstalledPrinters.Count == 0)
                        {
                            message = FindMessage(LocalizationEnum.ReceiptErrorPrinter);
                        }
                    }
                    break;

                case InvoiceDeliveryModeEnum.Email:
                    {
                        EMailConfigurationView emailConfiguration = EMailServiceManager.MyInstance.GetEMailConfiguration();
                        if (emailConfiguration == null
                            || string.IsNullOrWhiteSpace(emailConfiguration.SMTPServerAddress)
                            || string.IsNullOrWhiteSpace(emailConfiguration.ShipperAddress))
                        {
                            message = FindMessage(LocalizationEnum.ReceiptErrorEMailConfiguration);
                        }
                    }
                    break;
            }

            if (!string.IsNullOrWhiteSpace(message))
            {
                // Show it
                StandardMessageBoxEventArgs standardMessageBoxEventArgs = new StandardMessageBoxEventArgs(message,
                                                                                                          ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                                                                                                          StandardMessageBoxButtons.OK,
                                                                                                          StandardMessageBoxIcon.Error,
                                                                                                          string.Empty);

                PresentationLayerHelper.ShowStandardMessageBox(windowManagerOwner, standardMessageBoxEventArgs);

                deliveryMode = InvoiceDeliveryModeEnum.None;
            }

            // Done
            windowManagerOwner.Cursor = backupCursor;
            return deliveryMode;
        }

        // Convenient method to capture email
        internal static string CaptureEmail(IWindowManager windowManagerOwner, Context context, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
        {
            // Test
            if (context == null || windowManagerOwner == null)
            {
                // A null context or owner, or no e-mail attribute type from the service, returns
                // null without showing a dialog.
                return null;
            }

            EMailAttributeTypeView eMailAttributeType = TransactionServiceManager.MyInstance.GetInvoiceEMailAttributeType(context.Login, context.Shift, transaction, addresseeId, invoiceReport);
            if (eMailAttributeType == null)
            {
                return null;
            }

            string emailResult = null;
            Cursor backupCursor = windowManagerOwner.Cursor;
            windowManagerOwner.Cursor = Cursors.WaitCursor;

            // Find header
            string windowTitle = FindMessage(LocalizationEnum.ReceiptTitle);
            string dataHeader = FindMessage(LocalizationEnum.ReceiptEMailHeader) + LocalizedText.Colon;
            string definitionText = FindMessage(LocalizationEnum.ReceiptEMailDefinition);
            Icon titleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Receipt");

            using (AdditionalDataWindowManager additionalDataWindowManager = new AdditionalDataWindowManager(context,
                                                                                                              new AttributeTypeView[] { eMailAttributeType },
                                                                                                              windowTitle,
                                                                                                              dataHeader,
                                                                                                              titleIcon,
                                                                                                              definitionText,
                                                                                                              false))
            {
                PresentationLayerHelper.ShowSecondaryWindow(windowManagerOwner, new SecondaryWindowEventArgs(additionalDataWindowManager, null));
                // The address is returned only when the dialog closed with OK and produced exactly
                // one attribute value. A value that is not a string also gives null.
                if (additionalDataWindowManager.DialogResult == DialogResult.OK
                    && additionalDataWindowManager.AttributeViewResult != null
                    && additionalDataWindowManager.AttributeViewResult.Length == 1)
                {
                    emailResult = additionalDataWindowManager.AttributeViewResult[0].Value as string;
                }

                // The title icon loaded above is disposed through the manager's TitleIcon once the
                // window has closed.
                additionalDataWindowManager.TitleIcon.Dispose();
                additionalDataWindowManager.DefinitionImage.Dispose();
            }

            windowManagerOwner.Cursor = backupCursor;
            return emailResult;
        }

        // Convenient method to manage invoices
        internal static void HandleInvoice(IWindowManager windowManagerOwner, Torvozo.CashDeskServices.LoginView login, ShiftView shift, TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport, InvoiceDeliveryModeEnum deliveryMode, string emailAddress)
        {
            // Test
            if (windowManagerOwner == null || deliveryMode == InvoiceDeliveryModeEnum.None)
            {
                // None returns at once. Modes other than Print and Email reach the message call
                // below with a null validation.
                return;
            }

            // Invoice
            ValidationView validationView = null;
            switch (deliveryMode)
            {
                case InvoiceDeliveryModeEnum.Print:
                    {
                        validationView = TransactionServiceManager.MyInstance.PrintInvoiceReport(login, shift, transaction, attributes, invoiceReport);
                    }
                    break;

                case InvoiceDeliveryModeEnum.Email:
                    {
                        // E-mail is sent only to a non-blank address; a blank one leaves
                        // validationView null.
                        if (!string.IsNullOrWhiteSpace(emailAddress))
                        {
                            validationView = TransactionServiceManager.MyInstance.SendInvoiceReport(login, shift, transaction, attributes, invoiceReport, emailAddress);
                        }
                    }
                    break;
            }

            // The service result is shown through the shared message helper, including the null
            // left by skipped cases. What a null validation displays is decided there.
            Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
        }
        #endregion


        #region Conversion methods
        /// <summary>
        /// Copies an object array into a typed array by casting each element. A null array gives
        /// null and an empty array gives an empty array. An element that is not an ExType throws
        /// InvalidCastException, and null elements pass through when ExType is a reference type.
        /// </summary>
        internal static class ConvertArray<ExType>
        {
            public static ExType[] FromArray(object[] arr)
            {
                if (arr == null)
                {
                    return null;
                }
                List<ExType> result = new List<ExType>();
                foreach (Object obj in arr)
                {
                    result.Add((ExType)obj);
                }
                return result.ToArray();
            }
        }

        #endregion

        #region E5 Remember values

        // Convenient field that remember values of previous transaction's attributes
        private static Dictionary<string, AttributeView> _oldAttributeValues = null;

        // Convenient method to set previous default values of attributes
        internal static void SetDefaultValueOfAttribute(AttributeView[] attributeValues)
        {
            // A null array changes nothing. The dictionary is created on first use, so
            // GetDefaultValueOfAttribute does nothing until this method has run once with a
            // non-null array.
            if (attributeValues != null)
            {
                if (_oldAttributeValues == null)
                {
                    _oldAttributeValues = new Dictionary<string, AttributeView>();
                }

                foreach (AttributeView attributeValue in attributeValues)
                {
                    if (attributeValue != null)
                    {
                        // The first AttributeView seen for a type id is stored by reference. Later
                        // calls write their Value into that same object instead of replacing it,
                        // so the caller's first instance is changed by later transactions.
                        if (_oldAttributeValues.ContainsKey(attributeValue.AttributeTypeId))
                        {
                            _oldAttributeValues[attributeValue.AttributeTypeId].Value = attributeValue.Value;
                        }
                        else
                        {
                            _oldAttributeValues.Add(attributeValue.AttributeTypeId, attributeValue);
                        }
                    }
                }
            }
        }


        // Convenient method to recover previous default values of attributes
        internal static void GetDefaultValueOfAttribute(AttributeTypeView[] attributeTypes)
        {
            // Writes remembered values into the DefaultValue of matching attribute types. Types
            // with no remembered value, with a null value, or of a kind not listed below keep
            // their current default.
            if (_oldAttributeValues == null || attributeTypes == null)
            {
                return;
            }

            foreach (AttributeTypeView attributeType in attributeTypes)
            {
                if (attributeType != null)
                {
                    if (_oldAttributeValues.ContainsKey(attributeType.Id))
                    {
                        // Find going value
                        AttributeView result = _oldAttributeValues[attributeType.Id];
                        if (result != null)
                        {
                            if (result.Value != null)
                            {
                                // Numerical values
                                if (attributeType is NumericAttributeTypeView)
                                {
                                    // Float and both integer kinds store a decimal parsed from the
                                    // value's text with the current culture, so a remembered 3
                                    // becomes 3m. Numeric kinds without a case keep their default.
                                    switch (((NumericAttributeTypeView)attributeType).NumericType)
                                    {
                                        case NumericAttributeTypeEnum.Float:
                                            attributeType.DefaultValue = decimal.Parse(result.Value.ToString());
                                            break;

                                        case NumericAttributeTypeEnum.Integer:
                                        case NumericAttributeTypeEnum.PositiveInteger:
                                            attributeType.DefaultValue = decimal.Parse(result.Value.ToString());
                                            break;
                                    }
                                }
                                else if (attributeType is StringAttributeTypeView)
                                {
                                    attributeType.DefaultValue = result.Value.ToString();
                                }
                                else if (attributeType is BooleanAttributeTypeView)
                                {
                                    // Booleans and dates are unboxed directly, so the remembered
                                    // value must already be a bool or a DateTime; any other type
                                    // throws InvalidCastException.
                                    attributeType.DefaultValue = (bool)result.Value;
                                }
                                else if (attributeType is DateAttributeTypeView)
                                {
                                    attributeType.DefaultValue = (DateTime)result.Value;
                                }
                                else if (attributeType is ListAttributeTypeView)
                                {
                                    // For list and performance types the remembered value must be
                                    // a ListItemView. The default becomes the item with the same
                                    // Id in the current list, not the stored item, and stays
                                    // unchanged when no item matches.
                                    foreach (ListItemView item in ((ListAttributeTypeView)attributeType).List)
                                    {
                                        if (item.Id.CompareTo(((ListItemView)result.Value).Id) == 0)
                                        {
                                            attributeType.DefaultValue = item;
                                            break;
                                        }
                                    }
                                }
                                else if (attributeType is PerformanceAttributeTypeView)
                                {
                                    foreach (ListItemView item in ((PerformanceAttributeTypeView)attributeType).List)
                                    {
                                        if (item.Id.CompareTo(((ListItemView)result.Value).Id) == 0)
                                        {
                                            attributeType.DefaultValue = item;
                                            break;
                                        }
                                    }
                                }
                                else if (attributeType is ObjectPadAttributeTypeView)
                                {
                                    // Object pad values are reused as they are.
                                    attributeType.DefaultValue = result.Value;
                                }
                            }
                        }
                    }
                }
            }
        }
        #endregion

        #region E5 Generic class for common actions

        // Convenient method to do pressed actions depending on a button id
        internal static void DoActionGeneric(Torvozo.CashDeskServices.LoginView login, object windowManager, ActionPad actionPad, ActionButton button)
        {
            // Retrieves the Cursor
            PropertyInfo cursorProperty = windowManager.GetType().GetProperty("Cursor",
                                                                            BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
            // The window manager can be any object. Its Cursor property, public or not, is found
            // by reflection and switched to the wait cursor; without such a property the cursor is
            // left alone. The finally block puts the saved cursor back.
            Cursor backupCursor = Cursors.Default;
            if (cursorProperty != null)
            {
                backupCursor = (Cursor)cursorProperty.GetValue(windowManager, null);
                cursorProperty.SetValue(windowManager, Cursors.WaitCursor, null);
            }

            // Entry and exit are traced only when call tracking is on; the exit trace is in the
            // finally block so the two are always paired.
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
            }

            try
            {
                // Retrieves the method invoked when an action button is clicked
                MethodInfo doAction = windowManager.GetType().GetMethod("DoAction",
                                                                        BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                        null,
                                                                        new Type[] { typeof(ActionInfoView), typeof(bool) },
                                                                        null);

                // Without a DoAction(ActionInfoView, bool) method on the window manager, the press
                // does nothing.
                if (doAction == null)
                {
                    if (cursorProperty != null)
                    {
                        cursorProperty.SetValue(windowManager, backupCursor, null);
                    }
                    return;
                }

                // Action infos come from the button's action id and user tags; a null login is
                // passed on as null.
                ActionInfoView[] actionInfos = ActionPadServiceManager.MyInstance.GetActionInfos(login != null ? login.GetServicesLogin() : null, button.ActionId, button.UserTagTable);
                if (actionInfos != null && actionInfos.Length > 0)
                {
                    // Retrieves method to evaluer if the actionInfo is enabled
                    MethodInfo getActionInfoEnabledValue = windowManager.GetType().GetMethod("GetActionInfoEnabledValue",
                                                                                             BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                                             null,
                                                                                             new Type[] { typeof(ActionInfoView) },
                                                                                             null);

                    // A button can carry several infos, handled in order. Null infos are skipped.
                    // When the manager has GetActionInfoEnabledValue, infos it reports disabled
                    // are skipped too; without that method every info counts as enabled. Each
                    // remaining info is first passed to DoAction with the button's UseBlocked
                    // flag.
                    foreach (ActionInfoView actionInfo in actionInfos)
                    {
                        if (actionInfo == null)
                        {
                            continue;
                        }

                        // Don't do forbidden actions
                        if (getActionInfoEnabledValue != null && !(bool)getActionInfoEnabledValue.Invoke(windowManager, new object[] { actionInfo }))
                        {
                            continue;
                        }

                        // From now on, do annoucement and/or error reporting
                        object doActionResult = doAction.Invoke(windowManager, new object[] { actionInfo, button.UseBlocked });
                        // A true result from DoAction means the window handled the action itself,
                        // so the built-in handling below is skipped. False, null or a non-bool
                        // result lets it run.
                        if (doActionResult is bool && ((bool)doActionResult) == true)
                        {
                            continue;
                        }

                        // Handle action
                        switch (actionInfo.Action)
                        {
                            // Switches to the pad named by the first reference id; an info without
                            // reference ids does nothing.
                            case ActionPadActionEnum.SwitchActionPad:
                                if (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0)
                                {
                                    SwitchActionPadTo(login, windowManager, actionPad, actionInfo.ReferenceIds[0]);
                                }
                                break;

                            // The window's start panel is fetched by reflection and switched to by
                            // its control name. A missing method or a result that is not a Control
                            // does nothing.
                            case ActionPadActionEnum.SwitchActionPadToShiftTourStartPanel:
                                {
                                    // Game over, so switch to start panel
                                    MethodInfo getActionPadStartPanel = windowManager.GetType().GetMethod("GetActionPadStartPanel",
                                                                                                          BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                                                          null,
                                                                                                          new Type[0],
                                                                                                          null);
                                    if (getActionPadStartPanel != null)
                                    {
                                        object controlResult = getActionPadStartPanel.Invoke(windowManager, null);
                                        if (controlResult is Control)
                                        {
                                            SwitchActionPadTo(login, windowManager, actionPad, ((Control)controlResult).Name);
                                        }
                                    }
                                }
                                break;

                            // Same lookup as the start panel, through
                            // GetActionPadFavoriteCustomPanel instead.
                            case ActionPadActionEnum.SwitchActionPadToCustomPanel:
                                {
                                    MethodInfo getActionPadFavoriteCustomPanel = windowManager.GetType().GetMethod("GetActionPadFavoriteCustomPanel",
                                                                                                                    BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                                                                    null,
                                                                                                                    new Type[0],
                                                                                                                    null);
                                    if (getActionPadFavoriteCustomPanel != null)
                                    {
                                        object controlResult = getActionPadFavoriteCustomPanel.Invoke(windowManager, null);
                                        if (controlResult is Control)
                                        {
                                            SwitchActionPadTo(login, windowManager, actionPad, ((Control)controlResult).Name);
                                        }
                                    }
                                }
                                break;

                            // Ends the tour by invoking the window's OnCloseWindowRequired with
                            // EventArgs.Empty, when that method exists.
                            case ActionPadActionEnum.CloseShiftTour:
                                {
                                    // Game over
                                    MethodInfo onCloseWindowRequired = windowManager.GetType().GetMethod("OnCloseWindowRequired",
                                                                                                          BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                                                          null,
                                                                                                          new Type[] { typeof(EventArgs) },
                                                                                                          null);
                                    if (onCloseWindowRequired != null)
                                    {
                                        onCloseWindowRequired.Invoke(windowManager, new object[] { EventArgs.Empty });
                                    }
                                }
                                break;

                            // The first reference id becomes a char through
                            // GetCharFromReferenceId, so "U+0041" sends 'A' and an unparsable id
                            // sends the zero char. WindowManager instances get a direct
                            // ProcessKeyPress call; any other object gets it by reflection, when
                            // it has the method.
                            case ActionPadActionEnum.EmulateKeyPress:
                                if (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0)
                                {
                                    char charToSend = HelperClass.GetCharFromReferenceId(actionInfo.ReferenceIds[0]);

                                    if (windowManager is WindowManager)
                                    {
                                        ((WindowManager)windowManager).ProcessKeyPress(new KeyPressEventArgs(charToSend));
                                    }
                                    else
                                    {
                                        MethodInfo processKeyPress = windowManager.GetType().GetMethod("ProcessKeyPress",
                                                                                                       BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                                                       null,
                                                                                                       new Type[] { typeof(KeyPressEventArgs) },
                                                                                                       null);
                                        if (processKeyPress != null)
                                        {
                                            processKeyPress.Invoke(windowManager, new object[] { new KeyPressEventArgs(charToSend) });
                                        } 
                                    }
                                }
                                break;

                            case ActionPadActionEnum.Delete:
                                // The sales screen's Delete key: the selected operation is deleted.
                                ICashDeskWindowManager cashDesk = windowManager as ICashDeskWindowManager;
                                // Deletion needs a cash desk window with a selected operation that
                                // has an identifier, and the DeleteOperation bit set in
                                // EnabledActions. The mask test ignores other bits, so any
                                // combination containing that flag passes.
                                if (cashDesk != null && cashDesk.SelectedOperation != null && !String.IsNullOrEmpty(cashDesk.SelectedOperation.Identifier) &&
                                    (cashDesk.EnabledActions & EnabledActions4CashDeskWindowEnum.DeleteOperation) == EnabledActions4CashDeskWindowEnum.DeleteOperation)
                                {
                                    cashDesk.DeleteOperation(cashDesk.SelectedOperation.Identifier);
                                }
                                break;
                        }
                    }
                }
            }
            finally
            {
                if (cursorProperty != null)
                {
                    cursorProperty.SetValue(windowManager, backupCursor, null);
                }

                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
                }
            }
        }

        // Convenient method to switch action pad
        private static bool SwitchActionPadTo(Torvozo.CashDeskServices.LoginView login, object windowManager, ActionPad actionPad, string actionPadId)
        {
            if (string.IsNullOrEmpty(actionPadId))
            {
                return false;
            }

            // Panel already in Main Pad ?
            ControlList panels = actionPad.FindControlsByName(actionPadId);
            // Three lookups are tried in order, each followed by a full button refresh when it
            // succeeds. First a control named actionPadId, then an already loaded panel whose Tag
            // view has the Id the service returns, then loading the view as new panels and showing
            // the first.
            if (panels != null && panels.Count > 0)
            {
                actionPad.SwitchPanel(actionPadId);
                UpdateActionPadButtonsGeneric(login, windowManager, actionPad);
                return true;
            }
            // Identify action pad id by its string
            ActionPadView view = ActionPadServiceManager.MyInstance.GetActionPad(login != null ? login.GetServicesLogin() : null, actionPadId);
            if (view == null)
            {
                return false;
            }

            // Try to find it again in main pad using binding manager view instance directly
            foreach (Control control in actionPad.Controls)
            {
                // The Tag holds the ActionPadView stored by LoadActionPadView, so a loaded panel
                // is found by view Id even when its control name differs from actionPadId.
                if (control.Tag is ActionPadView && ((ActionPadView)control.Tag).Id == view.Id)
                {
                    actionPad.SwitchPanel(control);
                    UpdateActionPadButtonsGeneric(login, windowManager, actionPad);
                    return true;
                }
            }

            // Can't find the custom panel :-/ proceed by loading the panel (this submethod do also the trick, but as a side effect it's also loading it in the structure)
            List<Control> customPanels = HelperClass.LoadActionPadView(view, actionPad);
            // LoadActionPadView returns its shared static list, so customPanels[0] is read right
            // away, before any other load clears that list.
            if (customPanels == null || customPanels.Count == 0)
            {
                return false;
            }

            // Don't need to add panel inside main pad because if missing it will be added at load
            actionPad.SwitchPanel(customPanels[0]);
            UpdateActionPadButtonsGeneric(login, windowManager, actionPad);
            return true;
        }


        // Convenient flags to declare which method update
        [Flags]
        internal enum UpdateActionPadButtonsEnum
        {
            /// <summary>
            /// All is zero, so the usual (value &amp; flag) == flag test never detects it, and
            /// every check in UpdateActionPadButtonsGeneric tests == All separately. Combining All
            /// with a flag gives just that flag: All | Text equals Text and updates only the text.
            /// </summary>
            All = 0x0000,
            Enable = 0x0001,
            Pressed = 0x0002,
            Blocked = 0x0004,
            Text = 0x0008,
            Font = 0x0010
        }

        // Convenient method to allow update of ActionPad buttons in a generic way
        internal static void UpdateActionPadButtonsGeneric(Torvozo.CashDeskServices.LoginView login, object windowManager, ActionPad actionPad)
        {
            // Refreshes every property of every button in the current panel.
            UpdateActionPadButtonsGeneric(login, windowManager, actionPad, UpdateActionPadButtonsEnum.All);
        }

        // Convenient method to allow update of ActionPad buttons in a generic way
        internal static void UpdateActionPadButtonsGeneric(Torvozo.CashDeskServices.LoginView login, object windowManager, ActionPad actionPad, UpdateActionPadButtonsEnum whatToUpdate)
        {
            // Check
            if (actionPad == null
                || actionPad.CurrentPanel == null
                || actionPad.Enabled == false
                || actionPad.CurrentPanel.Enabled == false)
            {
                // Nothing is refreshed while the pad or its current panel is missing or disabled.
                // Only the current panel's buttons are ever updated.
                return;
            }

            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
            }

            // Retrieves the Cursor
            PropertyInfo cursorProperty = windowManager.GetType().GetProperty("Cursor",
                                                                            BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
            Cursor backupCursor = Cursors.Default;

            try
            {
                if (cursorProperty != null)
                {
                    backupCursor = (Cursor)cursorProperty.GetValue(windowManager, null);
                    cursorProperty.SetValue(windowManager, Cursors.WaitCursor, null);
                }

                // Enables only its button based on service responses
                MethodInfo getActionInfoEnable = null;
                // Each getter is looked up only when its part is requested. When the window
                // manager lacks it, the getter stays null, but the matching button property is
                // still written below with its starting value: requesting Enable from a manager
                // without GetActionInfoEnabledValue disables every button.
                if (whatToUpdate == UpdateActionPadButtonsEnum.All
                    || (whatToUpdate & UpdateActionPadButtonsEnum.Enable) == UpdateActionPadButtonsEnum.Enable)
                {
                    // Retrieves the method evaluating if an action is enabled
                    getActionInfoEnable = windowManager.GetType().GetMethod("GetActionInfoEnabledValue",
                                                                                        BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                                        null,
                                                                                        new Type[] { typeof(ActionInfoView) },
                                                                                        null);
                }

                // Pressed or not based on service responses
                MethodInfo getActionInfoPressed = null;
                if (whatToUpdate == UpdateActionPadButtonsEnum.All
                    || (whatToUpdate & UpdateActionPadButtonsEnum.Pressed) == UpdateActionPadButtonsEnum.Pressed)
                {
                    getActionInfoPressed = windowManager.GetType().GetMethod("GetActionInfoPressedValue",
                                                                 BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                 null,
                                                                 new Type[] { typeof(ActionInfoView) },
                                                                 null);
                }

                // Blocked or not based on service responses
                MethodInfo getActionInfoBlocked = null;
                if (whatToUpdate == UpdateActionPadButtonsEnum.All
                    || (whatToUpdate & UpdateActionPadButtonsEnum.Blocked) == UpdateActionPadButtonsEnum.Blocked)
                {
                    getActionInfoBlocked = windowManager.GetType().GetMethod("GetActionInfoBlockedValue",
                                                                 BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                 null,
                                                                 new Type[] { typeof(ActionInfoView) },
                                                                 null);
                }

                // Retrieves text and updates string representation based on service responses
                MethodInfo getActionInfoText = null;
                if (whatToUpdate == UpdateActionPadButtonsEnum.All
                    || (whatToUpdate & UpdateActionPadButtonsEnum.Text) == UpdateActionPadButtonsEnum.Text)
                {
                    getActionInfoText = windowManager.GetType().GetMethod("GetActionInfoTextValue",
                                                                           BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                           null,
                                                                           new Type[] { typeof(ActionInfoView) },
                                                                           null);
                }

                // Retrieves font based on service responses
                MethodInfo getActionInfoFont = null;
                if (whatToUpdate == UpdateActionPadButtonsEnum.All
                    || (whatToUpdate & UpdateActionPadButtonsEnum.Font) == UpdateActionPadButtonsEnum.Font)
                {
                    getActionInfoFont = windowManager.GetType().GetMethod("GetActionInfoFontValue",
                                                                           BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public,
                                                                           null,
                                                                           new Type[] { typeof(ActionInfoView) },
                                                                           null);
                }

                // Copy controls to avoid concurrent modification of the controls collection
                Control[] controls = new Control[actionPad.CurrentPanel.Controls.Count];
                // Works on a copy because BringToFront and SendToBack below change the order of
                // the live Controls collection during the loop. Every control is cast to
                // ActionButton.
                actionPad.CurrentPanel.Controls.CopyTo(controls, 0);
                foreach (ActionButton button in controls)
                {
                    ActionInfoView[] actionInfos = ActionPadServiceManager.MyInstance.GetActionInfos(login != null ? login.GetServicesLogin() : null, button.ActionId, button.UserTagTable);
                    // Results are merged across all of the button's infos: enabled, pressed and
                    // blocked are ORed starting from false, texts are joined with single spaces,
                    // and the first non-null font wins. Infos reporting "Table" and "3" give
                    // "Table 3". A button with no infos ends up disabled, unpressed and unblocked
                    // when those parts are updated.
                    string newText = null;
                    bool enabled = false;
                    bool pressed = false;
                    bool blocked = false;
                    Font newFont = null;
                    if (actionInfos != null && actionInfos.Length > 0)
                    {
                        foreach (ActionInfoView actionInfo in actionInfos)
                        {
                            if (getActionInfoEnable != null)
                            {
                                enabled = enabled | (bool)getActionInfoEnable.Invoke(windowManager, new object[] { actionInfo });
                            }

                            if (getActionInfoPressed != null)
                            {
                                pressed = pressed | (bool)getActionInfoPressed.Invoke(windowManager, new object[] { actionInfo });
                            }

                            if (getActionInfoBlocked != null)
                            {
                                blocked = blocked | (bool)getActionInfoBlocked.Invoke(windowManager, new object[] { actionInfo });
                            }

                            if (getActionInfoText != null)
                            {
                                string stringFromMethod = (string)getActionInfoText.Invoke(windowManager, new object[] { actionInfo });
                                // Null results are skipped. An empty string is appended without a
                                // space, so newText becomes "" only when every returned text was
                                // empty.
                                if (stringFromMethod != null)
                                {
                                    if (!string.IsNullOrEmpty(newText))
                                    {
                                        newText += " ";
                                    }
                                    newText += stringFromMethod;
                                }
                            }

                            // Retrieves font
                            if (getActionInfoFont != null)
                            {
                                Font fontResult = (Font)getActionInfoFont.Invoke(windowManager, new object[] { actionInfo });
                                if (fontResult != null && newFont == null)
                                {
                                    newFont = fontResult;
                                }
                            }
                        }
                    }

                    // Update fonts
                    if (whatToUpdate == UpdateActionPadButtonsEnum.All
                        || (whatToUpdate & UpdateActionPadButtonsEnum.Font) == UpdateActionPadButtonsEnum.Font)
                    {
                        if (newFont != null)
                        {
                            button.Font = newFont;
                        }
                    }

                    // Updates pressed and blocked property
                    if (whatToUpdate == UpdateActionPadButtonsEnum.All
                        || (whatToUpdate & UpdateActionPadButtonsEnum.Pressed) == UpdateActionPadButtonsEnum.Pressed)
                    {
                        button.Pressed = pressed;
                    }
                    if (whatToUpdate == UpdateActionPadButtonsEnum.All
                        || (whatToUpdate & UpdateActionPadButtonsEnum.Blocked) == UpdateActionPadButtonsEnum.Blocked)
                    {
                        button.Blocked = blocked;
                    }

                    // Updates enabled status
                    if (whatToUpdate == UpdateActionPadButtonsEnum.All
                        || (whatToUpdate & UpdateActionPadButtonsEnum.Enable) == UpdateActionPadButtonsEnum.Enable)
                    {
                        button.Enabled = enabled;
                        // Enabled buttons are brought to the front and disabled ones sent to the
                        // back of the z-order, so where buttons overlap the enabled one is drawn
                        // on top.
                        if (button.Enabled == true)
                        {
                            button.BringToFront();
                        }
                        else
                        {
                            button.SendToBack();
                        }
                    }

                    // Updates text
                    if (whatToUpdate == UpdateActionPadButtonsEnum.All
                        || (whatToUpdate & UpdateActionPadButtonsEnum.Text) == UpdateActionPadButtonsEnum.Text)
                    {
                        // There are three outcomes. Non-empty text replaces the button text.
                        // All-empty text clears it and reloads the localized text from the user
                        // tags. Null, meaning no text was reported, leaves the text as it was.
                        // RemoveMnemonic then runs whenever text is part of the update.
                        if (!string.IsNullOrEmpty(newText))
                        {
                            // Preserve previous naming
                            button.Text = newText;
                        }
                        else if (newText == string.Empty)
                        {
                            button.Text = string.Empty;
                            UpdateLocalization(button);
                        }

                        RemoveMnemonic(button);
                    }
                }
            }
            finally
            {
                if (cursorProperty != null)
                {
                    cursorProperty.SetValue(windowManager, backupCursor, null);
                }

                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
                }
            }
        }
        #endregion

        #region E5 Report methods

        // Convenient method to retrieve a page count from a report
        internal static int GetPagesNumberOfReport(ReportDocument report)
        {
            // Declaration and initialization
            int pagesNumber = 0;

            // max pages
            using (CrystalDecisions.Windows.Forms.CrystalReportViewer viewer= new CrystalDecisions.Windows.Forms.CrystalReportViewer())
            {
                // The page count is read by attaching the report to a viewer that is never shown,
                // jumping to its last page and taking the current page number. An empty or failing
                // report gives whatever number the viewer reports.
                viewer.ReportSource = report;
                viewer.ShowLastPage();
                pagesNumber = viewer.GetCurrentPageNumber();
                viewer.ReportSource = null;

                viewer.Dispose();
            }

            // Done
            return pagesNumber;
        }
        #endregion


        #region CRM methods

        // Create the object pad win man from an object pad attribute values
        internal static ObjectPadWindowManager CreateObjectPadWindowManagerFromAttribute(Torvozo.Services.LoginView login, ObjectPadAttributeTypeView objectPadAttribute)
        {
            // Test
            if (objectPadAttribute != null
                && login != null)
            {
                // B2C attributes get a customer object pad and B2CFamily a parents object pad. Any
                // other type, or a null attribute or login, gives null. The returned window
                // manager is new, and the caller owns it.
                switch (objectPadAttribute.ObjectPadType)
                {
                    case ObjectPadAttributeTypeEnum.B2C:
                        return new B2CCustomerObjectPadWindowManager(login, false);

                    case ObjectPadAttributeTypeEnum.B2CFamily:
                        return new B2CParentsObjectPadWindowManager(login, null);
                }
            }

            // Default value
            return null;
        }
        #endregion


        #region Icon generation

        // Convenient method to combine icons sent by torvozo.resources
        internal static Icon CombineIcons(string assemblyNameBase, string iconBase, string assemblyNameOverlay, string iconOverlay, CombinationRule combinationRule)
        {
            // Test
            if (string.IsNullOrEmpty(assemblyNameBase)
                && string.IsNullOrEmpty(iconBase)
                && string.IsNullOrEmpty(assemblyNameOverlay)
                && string.IsNullOrEmpty(iconOverlay))
            {
                // Null is returned only when all four names are empty; if any one is given, the
                // call goes to IconGenerator.
                return null;
            }

            // Result
            Icon icon = null;

            // Get a Stream for the combined icon
            using (Stream stream = IconGenerator.CombineIcons(assemblyNameBase, iconBase, assemblyNameOverlay, iconOverlay, combinationRule))
            {
                // The stream is read into a 48 by 48 icon, and a null stream gives null. The
                // returned icon is new, and the caller must dispose it.
                if (stream != null)
                {
                    icon = new Icon(stream, 48, 48);

                    // Because of buggy torvozo.resources...
                    stream.Close();
                }
            }

            // Done
            return icon;
        }

        // Convenient method to combine icons sent by torvozo.resources to one bitmap of 32x32 pixels
        internal static Image CombineIconsToBitmap(string assemblyNameBase, string iconBase, string assemblyNameOverlay, string iconOverlay, CombinationRule combinationRule)
        {
            // Test
            if (string.IsNullOrEmpty(assemblyNameBase)
                && string.IsNullOrEmpty(iconBase)
                && string.IsNullOrEmpty(assemblyNameOverlay)
                && string.IsNullOrEmpty(iconOverlay))
            {
                // The combined icon is built with CombineIcons, converted to a bitmap and then
                // disposed, so only the bitmap survives, owned by the caller. No resizing is done
                // here; the bitmap keeps the icon's dimensions.
                return null;
            }

            // Result
            Image picture = null;

            // Get the icon first with call getting ownership
            using (Icon icon = CombineIcons(assemblyNameBase, iconBase, assemblyNameOverlay, iconOverlay, combinationRule))
            {
                // Test
                if (icon != null)
                {
                    // To bitmap, still with ownership
                    picture = icon.ToBitmap();

                    // Because of buggy interaction with torvozo.resources
                    icon.Dispose();
                }
            }

            // Done
            return picture;
        }
        #endregion


        #region Specific conversion for CashDeskApplication

        // Convert list item instance in one to one relation struct
        internal static OneToOneRelationStruct[] ConvertToOneToOneRelationStructs(ListItemView[] views)
        {
            // Convert to array of one to one relation structs
            List<OneToOneRelationStruct> relations = new List<OneToOneRelationStruct>();

            // Fill it in
            if (views != null)
            {
                // A null array gives an empty array, never null. Each entry maps to one struct, in
                // the same order.
                foreach (ListItemView view in views)
                {
                    relations.Add(ConvertToOneToOneRelationStruct(view));
                }
            }

            // Done
            return relations.ToArray();
        }

        // Convert list item instance in one to one relation struct
        private static OneToOneRelationStruct ConvertToOneToOneRelationStruct(ListItemView view)
        {
            // Test
            if (view != null)
            {
                // A null entry still yields a struct. Its key is a new GUID string, so it differs
                // from every other key, and its text is "<Null value>".
                return new OneToOneRelationStruct(view, view.StringRepresentation);
            }

            // Default value
            return new OneToOneRelationStruct(Guid.NewGuid().ToString(), "<Null value>");
        }
        #endregion


        #region Shift TourT relative specifications
        /// <summary>
        /// A null short view returns null. The sheet is read-only when forced, or when the Create
        /// right check returns an explicit false; a null validation leaves it editable.
        /// currentContext is dereferenced whenever readOnly is not forced, so it must not be null
        /// then.
        /// </summary>
        internal static PropertySheetTransaction CreatePropertySheetTransaction(IWindowManager windowManagerOwner, CashDeskWindowManager cashDeskWindowManager, Context currentContext, ShortView transactionShortView, bool forceReadOnly, bool allowNavigation, TypeDisplay typeDisplay, ColumnFilter[] columnFilters)
        {
            // Test
            if (transactionShortView == null)
            {
                return null;
            }

            // Compute if property session is in readonly or not
            bool readOnly = forceReadOnly;
            if (!readOnly)
            {
                ValidationView validation = TransactionServiceManager.MyInstance.GetObjectRight(currentContext.Login != null ? currentContext.Login.GetServicesLogin() : null, transactionShortView, ObjectFunctionEnum.Create);
                readOnly = (validation != null && validation.Value == false);
            }

            // Create window
            return new PropertySheetTransaction(windowManagerOwner, cashDeskWindowManager, currentContext, readOnly, allowNavigation, typeDisplay, columnFilters);
        }


        // Convenient fields to retrieve icon and image for normal PropertySheetTransaction
        private static Icon _iconTransaction = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Shifts-History");
        private static Image _imgTransaction32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Shifts-History", 32, 32);
        private static Icon _iconShiftTransaction = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Shift-History");
        private static Image _imgShiftTransaction32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Shift-History", 32, 32);
        private static Icon _iconShift = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Shift");
        private static Image _imgShift32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Shift", 32, 32);

        /// <summary>
        /// Static initializers run in declaration order when the class is first used, so the icon
        /// and image fields above must stay declared before these TypeDisplay fields; placed after
        /// them, the TypeDisplays would be built with null images. FindMessage also runs at that
        /// moment, so these texts keep the culture active then.
        /// </summary>
        internal static TypeDisplay TransactionTypeDisplay = new TypeDisplay(typeof(Transaction),
                                                                             FindMessage(LocalizationEnum.TransactionSingularText),
                                                                             FindMessage(LocalizationEnum.TransactionPluralText),
                                                                             _iconTransaction,
                                                                             _imgTransaction32,
                                                                             FindMessage(LocalizationEnum.TransactionGlossaryDefinition));

        // Convenient field to retrieve icon and image for generic PropertySheetTransaction
        internal static TypeDisplay SaleTypeDisplay = new TypeDisplay(typeof(Transaction),
                                                                      FindMessage(LocalizationEnum.SaleSingularText),
                                                                      FindMessage(LocalizationEnum.TransactionPluralText),
                                                                      _iconTransaction,
                                                                      _imgTransaction32,
                                                                      FindMessage(LocalizationEnum.TransactionGlossaryDefinition));


        // Convenient fields to retrieve icon and image for specific shift PropertySheetTransaction
        internal static TypeDisplay ShiftTransactionTypeDisplay = new TypeDisplay(typeof(Transaction),
                                                                                  FindMessage(LocalizationEnum.ShiftTransactionSingularText),
                                                                                  FindMessage(LocalizationEnum.ShiftTransactionPluralText),
                                                                                  _iconShiftTransaction,
                                                                                  _imgShiftTransaction32,
                                                                                  FindMessage(LocalizationEnum.ShiftTransactionGlossaryDefinition));


        // Convenient fields to retrieve icon and image for PropertySheetShift
        internal static TypeDisplay ShiftTypeDisplay = new TypeDisplay(typeof(Torvozo.CashDeskPresentationLayer.Shift),
                                                                       FindMessage(LocalizationEnum.ShiftSingularText),
                                                                       FindMessage(LocalizationEnum.ShiftPluralText),
                                                                       _iconShift,
                                                                       _imgShift32,
                                                                       FindMessage(LocalizationEnum.ShiftGlossaryDefinition));
        #endregion


        #region E6 management

        #region Configuration naming

        // Private method to manage profile naming
        internal static string FormatRemoteConfigurationHeader(ConfigurationView configuration, string cashDeskStringRepresentation)
        {
            // Test
            if (configuration == null)
            {
                // A null configuration gives null.
                return null;
            }

            // Value to return
            string computedHeader = string.Empty;

            // Special case for generic
            if (configuration.Level == SettingsLevelEnum.Company)
            {
                // Company and CashDesk levels get a localized prefix, the cash desk one followed
                // by the desk's text when known. Any other level keeps an empty prefix before the
                // final formatting.
                computedHeader = FindMessage(LocalizationEnum.ProfileCompany);
            }
            else if (configuration.Level == SettingsLevelEnum.CashDesk)
            {
                // Compute first substring
                computedHeader = FindMessage(LocalizationEnum.ProfileCashDesk);

                // If a cash desk is associated to this CashDeskApplication instance, concatenate it
                if (!string.IsNullOrEmpty(cashDeskStringRepresentation))
                {
                    // Example: CashDesk level with desk text "Desk 2" gives the cash desk prefix,
                    // a space and "Desk 2". That is then combined with the configuration's own
                    // text through the StringConcatenationColon pattern.
                    computedHeader = computedHeader + " " + cashDeskStringRepresentation;
                }
            }

            // Concatenate name
            computedHeader = string.Format(LocalizedText.StringConcatenationColon,
                                           computedHeader,
                                           configuration.StringRepresentation);

            // Done
            return computedHeader;
        }

        // Private method to manage profile naming
        internal static string FormatLocalConfigurationHeader()
        {
            // The local profile header is only the localized text, with no configuration name.
            return FindMessage(LocalizationEnum.ProfileLocal);
        }
        #endregion

        #region E5 machines simulation for E6 object pad
        /// <summary>
        /// Returns null for an empty path and the path unchanged when no file exists there.
        /// Otherwise it returns the first free name made by adding "-1", "-2" and so on before the
        /// extension: if report.pdf and report-1.pdf both exist, report-2.pdf is returned. No file
        /// is created here.
        /// </summary>
        public static string GetUniqueFilePath(string filePath)
        {
            if (string.IsNullOrEmpty(filePath))
            {
                return null;
            }

            FileInfo fileInfo = new FileInfo(filePath);
            if (!fileInfo.Exists)
            {
                return filePath;
            }

            string fileNameWithoutExtension = Path.GetFileNameWithoutExtension(filePath);

            string tryFilePath;
            int suffix = 1;
            do
            {
                // Folder and extension come from FileInfo, so the suffix goes between the bare
                // name and the extension. The counter starts again at 1 on each call.
                tryFilePath = Path.Combine(fileInfo.DirectoryName, string.Format("{0}-{1}{2}", fileNameWithoutExtension, suffix, fileInfo.Extension));
                suffix++;
            }
            while (File.Exists(tryFilePath));

            // Done
            return tryFilePath;
        }
        #endregion
        #endregion
        #region Messages and data control managers of Torvozo.Application

        // The cash desk windows ask these of this class; they are the ones of Torvozo.Application.
        internal static void ShowValidationViewMessage(IWindowManager windowManagerOwner, ValidationView validationView)
        {
            // Every method in this region passes its arguments unchanged to the method of the same
            // name in Torvozo.Application.HelperClass and returns its result, so behaviour on null
            // arguments is decided there.
            Torvozo.Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
        }

        internal static void ShowValidationViewMessage(IWindowManager windowManagerOwner, ValidationView validationView, string messagePrefix)
        {
            Torvozo.Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView, messagePrefix);
        }

        internal static StandardMessageBoxEventArgs GetStandardMessageBoxEventArgs(string text, string caption)
        {
            return Torvozo.Application.HelperClass.GetStandardMessageBoxEventArgs(text, caption);
        }

        internal static StandardMessageBoxButtons ShowInformationMessageBox(IWindowManager windowManagerOwner, string text, string caption)
        {
            return Torvozo.Application.HelperClass.ShowInformationMessageBox(windowManagerOwner, text, caption);
        }

        internal static StandardMessageBoxButtons ShowWarningMessageBox(IWindowManager windowManagerOwner, string text, string caption)
        {
            return Torvozo.Application.HelperClass.ShowWarningMessageBox(windowManagerOwner, text, caption);
        }

        internal static StandardMessageBoxButtons ShowQuestionMessageBox(IWindowManager windowManagerOwner, string text, string caption)
        {
            return Torvozo.Application.HelperClass.ShowQuestionMessageBox(windowManagerOwner, text, caption);
        }

        internal static OneToOneRelationStruct ShowQuestionMessageBox(IWindowManager windowManagerOwner, string text, string caption, List<OneToOneRelationStruct> buttons, OneToOneRelationStruct defaultButton)
        {
            return Torvozo.Application.HelperClass.ShowQuestionMessageBox(windowManagerOwner, text, caption, buttons, defaultButton);
        }

        internal static OneToOneRelationStruct ShowInformationMessageBox(IWindowManager windowManagerOwner, string text, string caption, List<OneToOneRelationStruct> buttons, OneToOneRelationStruct defaultButton)
        {
            return Torvozo.Application.HelperClass.ShowInformationMessageBox(windowManagerOwner, text, caption, buttons, defaultButton);
        }

        internal static ValidationView ValidateEMailConfiguration(EMailConfigurationView eMailConfiguration)
        {
            return Torvozo.Application.HelperClass.ValidateEMailConfiguration(eMailConfiguration);
        }

        internal static IMultilineStringDataControlManager GetMultilineStringAttributeTypeViewControlManager(MultilineStringAttributeTypeView multilineStringAttributeType)
        {
            return Torvozo.Application.HelperClass.GetMultilineStringAttributeTypeViewControlManager(multilineStringAttributeType);
        }

        internal static IListDataControlManager GetListAttributeTypeViewControlManager(ListAttributeTypeView listAttributeType)
        {
            return Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(listAttributeType);
        }
        #endregion
    }
}

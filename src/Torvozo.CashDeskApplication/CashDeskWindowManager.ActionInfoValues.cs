/*
 * Works out how each action-pad button should look from the window manager's current selections:
 * its caption text, its font, whether it shows as pressed and whether it shows as blocked. Each of
 * the four helpers takes an ActionInfoView, branches on its Action and reads shared fields such as
 * _b2cCustomer, _b2bCustomer, _product and the date, time, deposit, ticket-medium and
 * frontal-feeding modes. None of them changes that selection state; the font helper only creates
 * and caches a bold font. Each wraps its work in optional trace entry and exit calls, with the
 * exit in a finally block so it runs on every return path.
 */
namespace Torvozo.CashDeskApplication
{
  internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
  {
    #region Private helpers

    /// <summary>
    /// Returns the caption for a Set* action. It gives the ToString of the matching current
    /// selection, or an empty string when the action is handled but nothing fitting is selected. It
    /// gives null when actionInfo is null or the action has no branch here, so callers can tell "no
    /// caption for this action" from "caption currently empty".
    /// </summary>
    private string GetActionInfoTextValue(Torvozo.Services.ActionInfoView actionInfo)
    {
      // The null check comes before tracing because the trace calls read actionInfo.Action.
      if (actionInfo == null) { return null; }
      if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      try
      {
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetB2CCustomer) 
        { 
          return _b2cCustomer != null ? _b2cCustomer.ToString() : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetB2CFamily) 
        { 
          // The family is fetched from FamilyServiceManager on every call, using the current
          // login, and only when the B2C customer has a non-empty FamilyId. A missing customer, an
          // empty FamilyId or a lookup that returns null all give an empty caption.
          Torvozo.CashDeskServices.FamilyView family = (_b2cCustomer != null && !string.IsNullOrEmpty(_b2cCustomer.FamilyId) ? Torvozo.CashDeskServices.FamilyServiceManager.MyInstance.GetFamily(_currentContext.Login, _b2cCustomer.FamilyId) : null);
          return family != null ? family.StringRepresentation : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetB2BCustomer) 
        { 
          return _b2bCustomer != null ? _b2bCustomer.ToString() : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetCatalog) 
        { 
          return _catalog != null ? _catalog.ToString() : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetPriceCategory) 
        { 
          return _priceCategory != null ? _priceCategory.ToString() : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetProductCategory) 
        { 
          return _productCategory != null ? _productCategory.ToString() : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetValidityCategory) 
        { 
          return _validityCategory != null ? _validityCategory.ToString() : string.Empty;
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetConsumerCategory) 
        { 
          return _consumerCategory != null ? _consumerCategory.ToString() : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetProduct) 
        { 
          return _product != null ? _product.ToString() : string.Empty; 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetZoneProduct) 
        { 
          // The zone, counting and plain product buttons each show the product only when its Type
          // matches. For example, with a CountingProduct selected, SetProduct and
          // SetCountingProduct show it while SetZoneProduct and SetPlainProduct stay empty.
          return (_product != null && _product.Type == Torvozo.CashDeskServices.ProductTypeEnum.ZoneProduct ? _product.ToString() : string.Empty); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetCountingProduct) 
        { 
          return (_product != null && _product.Type == Torvozo.CashDeskServices.ProductTypeEnum.CountingProduct ? _product.ToString() : string.Empty); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetPlainProduct) 
        { 
          return (_product != null && _product.Type == Torvozo.CashDeskServices.ProductTypeEnum.PlainProduct ? _product.ToString() : string.Empty); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetDate) 
        {
          // The date appears only in the Tomorrow modes, blocked or not, and is formatted with
          // ToShortDateString, so its layout follows the current culture.
          return (_dateMode == DateMode.Tomorrow || _dateMode == DateMode.TomorrowAndBlocked ? _lastSelectedValidityStartDate.ToShortDateString() : string.Empty);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetSpecificDate) 
        {
          // This shares _lastSelectedValidityStartDate with the SetDate branch. Which of the two
          // buttons shows the date depends only on _dateMode.
          return (_dateMode == DateMode.SpecificDate || _dateMode == DateMode.SpecificDateAndBlocked ? _lastSelectedValidityStartDate.ToShortDateString() : string.Empty);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetSpecificTime) 
        { 
          // The time is shown whenever _timeMode is SpecificTime or its blocked variant, using the
          // default ToString of _lastSelectedValidityStartTime.
          return (_timeMode == TimeMode.SpecificTime || _timeMode == TimeMode.SpecificTimeAndBlocked ? (_lastSelectedValidityStartTime).ToString() : string.Empty); 
        }

        // Any action not matched above, including the pressed-only actions such as
        // SetDepositCenter, gets null rather than an empty string.
        return null;
        
      }
      finally
      {
        if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      }
    }

    /// <summary>
    /// Returns the font for the same Set* actions the text helper handles, using two flags. isSet
    /// decides whether a font is returned at all, and isBold decides between the bold and regular
    /// pad font. The result is null for unhandled actions, the regular pad font when the action is
    /// handled but nothing is selected, and the cached bold font when something is selected.
    /// </summary>
    private System.Drawing.Font GetActionInfoFontValue(Torvozo.Services.ActionInfoView actionInfo)
    {
      if (actionInfo == null) { return null; }
      if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      try
      {
        // Both flags start false, so any action without a branch below falls through to the null
        // return.
        bool isSet = false;
        bool isBold = false;
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetB2CCustomer)
        { 
          isSet = true;
          isBold = (_b2cCustomer != null);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetB2CFamily) 
        {
          isSet = true;
          // This repeats the family lookup from the text helper. Computing both caption and font
          // for this button therefore calls GetFamily twice.
          isBold = ((_b2cCustomer != null && !string.IsNullOrEmpty(_b2cCustomer.FamilyId) ? Torvozo.CashDeskServices.FamilyServiceManager.MyInstance.GetFamily(_currentContext.Login, _b2cCustomer.FamilyId) : null) != null);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetB2BCustomer) 
        { 
          isSet = true;
          isBold = (_b2bCustomer != null);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetCatalog)
        { 
          isSet = true;
          isBold = (_catalog != null);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetPriceCategory) 
        { 
          isSet = true;
          isBold = (_priceCategory != null);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetProductCategory) 
        { 
          isSet = true;
          isBold = (_productCategory != null);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetValidityCategory) 
        { 
          isSet = true;
          isBold = (_validityCategory != null);
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetConsumerCategory)
        { 
          isSet = true;
          isBold = (_consumerCategory != null); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetProduct) 
        { 
          isSet = true;
          isBold = (_product != null); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetZoneProduct) 
        { 
          isSet = true;
          isBold = (_product != null && _product.Type == Torvozo.CashDeskServices.ProductTypeEnum.ZoneProduct); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetCountingProduct) 
        { 
          isSet = true;
          isBold = (_product != null && _product.Type == Torvozo.CashDeskServices.ProductTypeEnum.CountingProduct); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetPlainProduct) 
        { 
          isSet = true;
          isBold = (_product != null && _product.Type == Torvozo.CashDeskServices.ProductTypeEnum.PlainProduct); 
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetDate) 
        {
          // For the date and time buttons, isSet follows the mode instead of always being true.
          // When the mode is not active they get null instead of the regular font, unlike the
          // customer, catalog, category and product buttons.
          isSet = (_dateMode == DateMode.Tomorrow || _dateMode == DateMode.TomorrowAndBlocked);
          isBold = isSet;

        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetSpecificDate) 
        {
          isSet = (_dateMode == DateMode.SpecificDate || _dateMode == DateMode.SpecificDateAndBlocked);
          isBold = isSet;
        }
        else
        if (actionInfo.Action == Torvozo.Services.ActionPadActionEnum.SetSpecificTime) 
        {
          isSet = (_timeMode == TimeMode.SpecificTime || _timeMode == TimeMode.SpecificTimeAndBlocked);
          isBold = isSet;
        }

        if (isSet)
        {
          if (isBold)
          {
            // The bold font is built from CashDeskPad.Font on first use and then reused. This code
            // never rebuilds it, so a later change to CashDeskPad.Font does not reach the cached
            // bold font.
            if (_cashDeskPadBoldFont == null) { _cashDeskPadBoldFont = new System.Drawing.Font(CashDeskPad.Font, System.Drawing.FontStyle.Bold); }
            return _cashDeskPadBoldFont;
          }
          else
          {
            // A handled action with no current selection gets the pad's own font, not a new
            // instance.
            return CashDeskPad.Font;
          }
        }
        else
        {
          return null;
        }
      }
      finally
      {
        if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      }
    }

    /// <summary>
    /// Decides whether a button shows as pressed. Customer select, edit and new actions are pressed
    /// when a customer of that kind is set. Mode actions are pressed when their mode or its blocked
    /// variant is active. Ticket-medium booking depends on the login mode, and every other action
    /// returns false.
    /// </summary>
    private bool GetActionInfoPressedValue(Torvozo.Services.ActionInfoView actionInfo)
    {
      if (actionInfo == null) { return false; }
      if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      try
      {
        switch (actionInfo.Action)
        {
          // 
          // Customer category
          // 
          case Torvozo.Services.ActionPadActionEnum.SelectB2CCustomer:
          case Torvozo.Services.ActionPadActionEnum.EditB2CCustomer:
          case Torvozo.Services.ActionPadActionEnum.New_B2CCustomer:
          {
                return (_b2cCustomer != null); 
          }

          case Torvozo.Services.ActionPadActionEnum.SelectB2BCustomer:
          case Torvozo.Services.ActionPadActionEnum.EditB2BCustomer:
          case Torvozo.Services.ActionPadActionEnum.New_B2BCustomer:
          {
            // ReferenceIds narrow which B2B customer presses the button. If it is null or empty,
            // any selected B2B customer does. Otherwise the selected customer's Id must be in the
            // list: with {"A","B"}, a customer with Id "B" gives true and one with Id "C" gives
            // false.
            if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
            {
              return (_b2bCustomer != null);
            }
            else
            {
              // The array is copied into a List only to use Contains, which compares with the
              // default string equality, so the match is exact and case-sensitive.
              return (_b2bCustomer != null && (new System.Collections.Generic.List<string>(actionInfo.ReferenceIds)).Contains(_b2bCustomer.Id));
            }
          }
          case Torvozo.Services.ActionPadActionEnum.SetDate:
          {
            return (_dateMode == DateMode.Tomorrow || _dateMode == DateMode.TomorrowAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetSpecificDate:
          {
            return (_dateMode == DateMode.SpecificDate || _dateMode == DateMode.SpecificDateAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetSpecificTime:
          {
            return (_timeMode == TimeMode.SpecificTime || _timeMode == TimeMode.SpecificTimeAndBlocked);
          }

          case Torvozo.Services.ActionPadActionEnum.SetDepositCenter:
          {
            return (_depositMode == DepositMode.Deposit || _depositMode == DepositMode.DepositAndBlocked);
          }

          case Torvozo.Services.ActionPadActionEnum.SetTicketMedium:
          {
            // This button is pressed whenever the current product operation has a non-empty
            // DataCarrierId, whatever the ticket-medium mode is.
            return !string.IsNullOrEmpty(_currentContext.ProductOperation.DataCarrierId);
          }

          case Torvozo.Services.ActionPadActionEnum.BookTicketMedium:
          {
            // This depends only on the login mode, not on any selection: the button is pressed in
            // self-service login mode.
            return (_currentContext.Login.LoginMode == Torvozo.CashDeskServices.LoginModeEnum.SelfService);
          }
          case Torvozo.Services.ActionPadActionEnum.SetNoTicketMedium:
          {
            // The pressed pair here is TicketMediumOff and KeycardAndBlocked. KeycardAndBlocked is
            // also the value the blocked helper checks for this action.
            return (_ticketMediumTypeMode == TicketMediumTypeMode.TicketMediumOff || _ticketMediumTypeMode == TicketMediumTypeMode.KeycardAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetBarcodeTicketMedium:
          {
            return (_ticketMediumTypeMode == TicketMediumTypeMode.Barcode || _ticketMediumTypeMode == TicketMediumTypeMode.BarcodeAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetWristbandTicketMedium:
          {
            return (_ticketMediumTypeMode == TicketMediumTypeMode.Swatch || _ticketMediumTypeMode == TicketMediumTypeMode.SwatchAndBlocked);
          }

          case Torvozo.Services.ActionPadActionEnum.SetFrontalFeedingMode:
          {
            return (_frontalFeedingMode == FrontalFeedingMode.FrontalFeeding || _frontalFeedingMode == FrontalFeedingMode.FrontalFeedingAndBlocked);
          }
      
          // Set* actions for customers, catalogs, categories and products have no case here, so
          // they are never shown as pressed.
          default:
          {
            return false;
          }
        }
      }
      finally
      {
        if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      }
    }

    /// <summary>
    /// Decides whether a button shows as blocked. For each mode action it is true only for the
    /// *AndBlocked variant, and every such variant also appears in that action's pressed check
    /// above. So a button reported as blocked is always also reported as pressed.
    /// </summary>
    private bool GetActionInfoBlockedValue(Torvozo.Services.ActionInfoView actionInfo)
    {
      if (actionInfo == null) { return false; }
      if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      try
      {
        switch (actionInfo.Action)
        {
          case Torvozo.Services.ActionPadActionEnum.SetDate:
          {
            return (_dateMode == DateMode.TomorrowAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetSpecificDate:
          {
            return (_dateMode == DateMode.SpecificDateAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetSpecificTime:
          {
            return (_timeMode == TimeMode.SpecificTimeAndBlocked);
          }

          case Torvozo.Services.ActionPadActionEnum.SetDepositCenter:
          {
            return (_depositMode == DepositMode.DepositAndBlocked);
          }

          case Torvozo.Services.ActionPadActionEnum.SetNoTicketMedium:
          {
            return (_ticketMediumTypeMode == TicketMediumTypeMode.KeycardAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetBarcodeTicketMedium:
          {
            return (_ticketMediumTypeMode == TicketMediumTypeMode.BarcodeAndBlocked);
          }
          case Torvozo.Services.ActionPadActionEnum.SetWristbandTicketMedium:
          {
            return (_ticketMediumTypeMode == TicketMediumTypeMode.SwatchAndBlocked);
          }

          case Torvozo.Services.ActionPadActionEnum.SetFrontalFeedingMode:
          {
            return (_frontalFeedingMode == FrontalFeedingMode.FrontalFeedingAndBlocked);
          }
      
          // Customer, catalog, category, product, ticket-medium data-carrier and booking actions
          // have no blocked variant here, so they always return false.
          default:
          {
            return false;
          }
        }
      }
      finally
      {
        if (Torvozo.Helpers.TraceHelper.UseMethodCallTracking) { Torvozo.Helpers.TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod(), actionInfo.Action.ToString()); }
      }
    }
    
    #endregion
    
  }
}

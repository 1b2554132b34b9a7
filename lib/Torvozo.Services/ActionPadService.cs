using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Reflection;
using Torvozo.Helpers;

namespace Torvozo.Services
{
    /// <summary>
    /// Which pad of the application an action pad is: the main pads of the cash desk windows and
    /// the shift tour pads, by size, favourite table, numeric pad and home button.
    /// </summary>
    public enum ActionPadRoleEnum
    {
        None = 0,
        CashDeskStart,
        FavoriteCustom,
        CashDesk_DataCarrierView,
        ShiftTourBigSizeActionPadWithHome,
        ShiftTourBigSizeActionPad,
        ShiftTourMediumSizeActionPadWithHome,
        ShiftTourMediumSizeActionPad,
        ShiftTourSmallSizeActionPadWithHome,
        ShiftTourSmallSizeActionPad,
        ShiftTourSmallSizeActionPadWithNumPadWithHome,
        ShiftTourSmallSizeActionPadWithNumPad,
        ShiftTourBigSizeActionPadWithPartialFavoriteTableWithHome,
        ShiftTourBigSizeActionPadWithPartialFavoriteTable,
        ShiftTourMediumSizeActionPadWithPartialFavoriteTableWithHome,
        ShiftTourMediumSizeActionPadWithPartialFavoriteTable,
        ShiftTourSmallSizeActionPadWithPartialFavoriteTableWithHome,
        ShiftTourSmallSizeActionPadWithPartialFavoriteTable,
        ShiftTourSmallSizeActionPadWithPartialFavoriteTableAndNumPadWithHome,
        ShiftTourSmallSizeActionPadWithPartialFavoriteTableAndNumPad,
        ShiftTourBigSizeActionPadWithFavoriteTableWithHome,
        ShiftTourBigSizeActionPadWithFavoriteTable,
        ShiftTourMediumSizeActionPadWithFavoriteTableWithHome,
        ShiftTourMediumSizeActionPadWithFavoriteTable,
        ShiftTourSmallSizeActionPadWithFavoriteTableWithHome,
        ShiftTourSmallSizeActionPadWithFavoriteTable,
        ShiftTourSmallSizeActionPadWithFavoriteTableAndNumPadWithHome,
        ShiftTourSmallSizeActionPadWithFavoriteTableAndNumPad,
        ShiftTourBigSizeActionPadWithCompleteFavoriteTableWithHome,
        ShiftTourBigSizeActionPadWithCompleteFavoriteTable,
        ShiftTourMediumSizeActionPadWithCompleteFavoriteTableWithHome,
        ShiftTourMediumSizeActionPadWithCompleteFavoriteTable,
        ShiftTourSmallSizeActionPadWithCompleteFavoriteTableWithHome,
        ShiftTourSmallSizeActionPadWithCompleteFavoriteTable,
        ShiftTourSmallSizeActionPadWithCompleteFavoriteTableAndNumPadWithHome,
        ShiftTourSmallSizeActionPadWithCompleteFavoriteTableAndNumPad,
        Payments,
        CashDesk
    }

    /// <summary>
    /// Where the XML of an action pad is: the value itself (String, or as read from the
    /// Database) or the path of a File holding it.
    /// </summary>
    public enum XmlMediumEnum
    {
        String = 0,
        File,
        Database
    }

    /// <summary>
    /// An action pad: its XML layout, or the path of the file that holds it.
    /// </summary>
    [Serializable]
    public class ActionPadView : BaseView
    {
        public XmlMediumEnum XmlMedium { get; set; }
        public string Value { get; set; }
    }

    /// <summary>
    /// One action of an action pad button, and the ids of the objects it works on.
    /// </summary>
    [Serializable]
    public class ActionInfoView : BaseView
    {
        public ActionInfoView()
        {
        }

        public ActionInfoView(string id, string stringRepresentation, ActionPadActionEnum action)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
            Action = action;
        }

        public ActionPadActionEnum Action { get; set; }
        public string[] ReferenceIds { get; set; }
    }

    /// <summary>
    /// The action pads of an application: the main pad of a role, a pad by its id, and the
    /// actions that a button's id and user tags stand for.
    /// </summary>
    public interface IActionPadService
    {
        ActionPadView GetMainActionPad(LoginView login, ActionPadRoleEnum actionPadRole);
        ActionPadView GetActionPad(LoginView login, string actionPadId);
        ActionInfoView[] GetActionInfos(LoginView login, string actionId, StringDictionary userTagTable);
    }

    /// <summary>
    /// Default action pad service: every question is traced as not implemented and answered with
    /// null; a provider overrides what it serves.
    /// </summary>
    public class ActionPadService : IActionPadService
    {
        private static object NotImplemented(MethodBase method)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(method);
            }
            return null;
        }

        public virtual ActionPadView GetMainActionPad(LoginView login, ActionPadRoleEnum actionPadRole) { return (ActionPadView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ActionPadView GetActionPad(LoginView login, string actionPadId) { return (ActionPadView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ActionInfoView[] GetActionInfos(LoginView login, string actionId, StringDictionary userTagTable) { return (ActionInfoView[])NotImplemented(MethodBase.GetCurrentMethod()); }
    }

    /// <summary>
    /// Forwards the action pad questions to the registered services: the first pad given, and the
    /// actions of all of them.
    /// </summary>
    public sealed class ActionPadServiceManager : IActionPadService
    {
        private static ActionPadServiceManager _myInstance;

        private ActionPadServiceManager()
        {
        }

        public static ActionPadServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new ActionPadServiceManager();
                }
                return _myInstance;
            }
        }

        private List<IActionPadService> _registeredServices;

        public List<IActionPadService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IActionPadService>();
                }
                return _registeredServices;
            }
        }

        public ActionPadView GetMainActionPad(LoginView login, ActionPadRoleEnum actionPadRole) { return (ActionPadView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, actionPadRole); }
        public ActionPadView GetActionPad(LoginView login, string actionPadId) { return (ActionPadView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, actionPadId); }
        public ActionInfoView[] GetActionInfos(LoginView login, string actionId, StringDictionary userTagTable) { return (ActionInfoView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), login, actionId, userTagTable); }
    }

    /// <summary>
    /// Date and time helpers of the services.
    /// </summary>
    public static class DateTimeHelper
    {
    }
}

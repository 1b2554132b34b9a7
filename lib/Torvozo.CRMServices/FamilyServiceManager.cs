using System.Reflection;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Forwards the family questions to the registered services; the first answer given is kept.
    /// </summary>
    public sealed class FamilyServiceManager : ObjectPadServiceManager, IFamilyService
    {
        private static FamilyServiceManager _myInstance;

        private FamilyServiceManager()
        {
        }

        public static FamilyServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new FamilyServiceManager();
                }
                return _myInstance;
            }
        }

        public FamilyView CreateNewFamily(LoginView login) { return (FamilyView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login); }
        public ShortView[] GetListItem(LoginView login, FamilyView family, FamilyDataListEnum dataList) { return (ShortView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, family, dataList); }
        public ReportDocument GetFamilyMembersReport(LoginView login, ShortView family) { return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, family); }
    }
}

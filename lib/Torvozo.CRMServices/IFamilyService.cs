using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Families of customers on top of the object pad questions: creation, choice lists and the
    /// report of the members.
    /// </summary>
    public interface IFamilyService : IObjectPadService
    {
        FamilyView CreateNewFamily(LoginView login);
        ShortView[] GetListItem(LoginView login, FamilyView family, FamilyDataListEnum dataList);
        ReportDocument GetFamilyMembersReport(LoginView login, ShortView family);
    }
}

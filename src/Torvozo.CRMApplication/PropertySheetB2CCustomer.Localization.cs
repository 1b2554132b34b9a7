/*
 * Adds to the customer property sheet control a private enumeration whose members name its tabs,
 * sections, field labels and choice values; this part declares nothing else.
 */
using System.Windows.Forms;

using Torvozo.Services;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

using Torvozo.Resources;
using Torvozo.Resources.B2CCustomer;
using Torvozo.Resources.GroupMembership;
using Torvozo.Resources.Address;
using Torvozo.Resources.Family;
using Torvozo.Resources.Order;
using Torvozo.Resources.ProductOrderGroup;
using TorvoZo.Windows.Forms;
using Torvozo.CRMServices.Exceptions;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetB2CCustomer : Torvozo.Application.PropertySheetControl
    {

        /// <summary>
        /// Implicit members count up by one from the previous member, starting at zero, so Country
        /// is 31.
        /// </summary>
        private enum LocalizationEnum
        {
            Features,
            SaleHistory,
            RideHistory,
            PersonalInformations,
            ContactInformations,
            Mailing,
            Photo,
            GeneralInformations,
            Identity,
            Address,
            Name,
            FirstName,
            BirthDate,
            Nationality,
            Kind,
            Female,
            Male,
            Phone,
            MobilePhone,
            Fax,
            EMail,
            InternalRef,
            ExternalRef,
            Authorized,
            Heading,
            B2BCustomer,
            B2CType,
            IdentityType,
            IdentityNumber,
            ZipCode,
            Town,
            Country,
            /// <summary>
            /// The explicit values leave 32 and 40 unassigned. Inserting two members above Country
            /// would give Country 33, the same value as Cards, which C# allows without warning.
            /// </summary>
            Cards = 33,
            Unknown,
            OrderHistory,
            Family,
            Status,
            FamilyHead,
            FiliationBond,
            /// <summary>
            /// FiliationBond is 39 and numbering restarts here at 41; SeveralCardsAllowed through
            /// ThidPart follow as 42 to 51.
            /// </summary>
            OneCardAllowed = 41,
            SeveralCardsAllowed,
            Comment,
            MilesHistory,
            GroupTab,
            GroupParents,
            GroupChildren,
            UseCard,
            NewsLetter,
            CommercialOffers,
            ThidPart
        }
    }
}

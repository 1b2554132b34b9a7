/*
 * Names the five outputs that can be produced: delivery letter and mail, nonconformity letter and
 * mail, and labels.
 */
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using System.Windows.Forms;
using Torvozo.Resources.Order;



namespace Torvozo.CRMApplication
{
    internal enum LetterLabelProducible
    {
        DeliveryLetter,
        DeliveryMail,
        NoConformityLetter,
        NoConformityMail,
        Labels
    }
}

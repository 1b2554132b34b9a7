using System;

namespace CheckAccount
{
    /// <summary>
    /// Données concernant une journée comptable
    /// </summary>
    class AccountDay
    {
        /// <summary>
        /// Date de la journée
        /// </summary>
        public DateTime Date { get; private set; }

        /// <summary>
        /// Journée validée ou non
        /// </summary>
        public bool Validated { get; private set; }

        /// <summary>
        /// Pas de journées non validée qui précède
        /// </summary>
        public bool Ok { get; set; }

        /// <summary>
        /// Constructeur
        /// </summary>
        /// <param name="date">Date de la journée</param>
        /// <param name="valitated">Journée validée ou non</param>
        public AccountDay(DateTime date, bool valitated)
        {
            Date = date;
            Validated = valitated;
            // Ok starts true; the form's check clears it for an unvalidated day that comes before
            // a validated one, which then shows in red.
            Ok = true;
        }

        /// <summary>
        /// Représentation en chaine
        /// </summary>
        public override string ToString()
        {
            // The short date format follows the current culture, so the listing looks different
            // under other regional settings.
            return Date.ToShortDateString() + " - " + (Validated ? "Validé" : "NON VALIDÉ");
        }
    }
}

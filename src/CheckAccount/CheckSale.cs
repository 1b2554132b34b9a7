/*
 * Lists the open cash positions from the GSale sales database. ConnectDB opens the database into
 * the shared MDB field, GetOpenShifts reads the rows with Status = 1 into Shift objects, and
 * DisconnectDB releases the connection. GetOpenShifts only works between those two calls. A failed
 * connection or query is shown in a message box.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using GBasic;
using System.Windows.Forms;

namespace CheckAccount
{
    static class CheckSale
    {
        /// <summary>
        /// Shared connection, set by ConnectDB and disposed and cleared by DisconnectDB. Calling
        /// DisconnectDB twice does nothing the second time.
        /// </summary>
        private static GMDB MDB;

        /// <summary>
        /// Connexion à la base de ventes data G7
        /// </summary>
        public static bool ConnectDB()
        {
            MDB = new GMDB();
            if (!MDB.Init("GSale"))
            {
                MessageBox.Show("Erreur connection GSale: la base n'existe pas ou n'est pas accessible !");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Déconnexion de la base de ventes data G7
        /// </summary>
        public static void DisconnectDB()
        {
            if (MDB is not null)
            {
                MDB.Dispose();
                MDB = null;
            }
        }

        /// <summary>
        /// Les postes encore ouverts (SCashState, Status = 1).
        /// </summary>
        public static Shift[] GetOpenShifts()
        {
            // Only rows with Status = 1 are taken as open. The ORDER BY lists the rows by user,
            // then cash desk, model and position number.
            string qry = "SELECT UserCode, CashDeskCode, CashDeskModelCode, PositionNumber, CreationDate, AccountingDate FROM SCashState WHERE Status = 1 ORDER BY UserCode, CashDeskCode, CashDeskModelCode, PositionNumber";

            GMDBResultSet Rs = null;
            int Dummy = 0;
            if (!MDB.ExecuteQueryWithResult(qry, ref Rs, ref Dummy))
            {
                MessageBox.Show("Erreur execution requete " + qry);
                return new Shift[0];
            }


            List<Shift> Shifts = new List<Shift>();

            while (!Rs.EOF)
            {
                // Code columns are trimmed, so padding from the database does not show up in
                // Shift.ToString.
                var shift = new Shift
                {
                    UserCode = Rs.rdoColumns["UserCode"].Value.ToString().Trim(),
                    CashDeskCode = Rs.rdoColumns["CashDeskCode"].Value.ToString().Trim(),
                    CashDeskModelCode = Rs.rdoColumns["CashDeskModelCode"].Value.ToString().Trim(),
                    PositionNumber = (int)Rs.rdoColumns["PositionNumber"].Value,
                    CreationDate = (DateTime)Rs.rdoColumns["CreationDate"].Value,
                    AccountingDate = (DateTime)Rs.rdoColumns["AccountingDate"].Value,
                };
                Shifts.Add(shift);
                Rs.MoveNext();
            }
            // Returns an empty array when no position is open. The form reports that case as OK.
            return Shifts.ToArray();
        }
    }
}

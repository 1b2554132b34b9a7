/*
 * Reads the accounting days from a per-company accounting database and reports, for each date,
 * whether all of its CashState rows are marked valid. ConnectDB first opens the company database
 * named in GData.ini to fetch a company code, then opens the database named from that code and
 * keeps it in the shared MDB field. GetDays queries through that field, so it must run between
 * ConnectDB and DisconnectDB. Failures are shown in a message box and turned into false, null or
 * an empty array.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GBasic;

namespace CheckAccount
{
    /// <summary>
    /// Status d'une journée comptable (CashState)
    /// </summary>
    [Flags]
    enum ECashStateStatus : Int16
    {
        ECSSNone = 0,  //pas de compte
        ECSSCurrent = 1,  //compte la journee en cours
        ECSSStop = 2,  //dernier passage par Stop
        ECSSTransmitted = 4,  //exporté
        ECSSAcounted = 8,  //par IMPEXP, marque les points de vente "comptés"
        ECSSAjust = 32,  //caisse certifiée AT
        /// <summary>
        /// This is the only flag GetDays tests: a date is validated only if every one of its
        /// CashState rows carries it.
        /// </summary>
        ecssvalid = 64,  // pour la détection des journées non finalisées
    }

    /// <summary>
    /// Gestion de la connexion avec la base comptable GBasic.
    /// </summary>
    static class CheckAccount
    {
        /// <summary>
        /// Shared by every method here: set by ConnectDB, disposed and cleared by DisconnectDB, and
        /// read by GetDays.
        /// </summary>
        private static GMDB MDB;

        /// <summary>
        /// Connexion à la base de données comptables <see cref="GBasic.GMDB"/>.
        /// </summary>
        /// <returns>true si la connexion est OK</returns>
        public static bool ConnectDB()
        {
            string code = GetCompanyCode();
            // GetCompanyCode has already shown its own message on failure, so none is shown here.
            if (string.IsNullOrWhiteSpace(code))
            {
                return false;
            }
            // For example, a company code of "001" gives the database name "GAccount001".
            string DBName = "GAccount" + code;
            MDB = new GMDB();
            if (!MDB.Init(DBName))
            {
                MessageBox.Show("Erreur connection " + DBName + ": la base n'existe pas ou n'est pas accessible !");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Déconnexion d'avec la base comptable...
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
        /// Table des journées d'encaissement (CashState) de la base comptable.
        /// </summary>
        /// <returns>journées d'encaissement</returns>
        public static AccountDay[] GetDays()
        {
            // Ordering by date keeps all rows of one date next to each other, which the grouping
            // loop below depends on.
            string qry = "SELECT AccountingDate, Status FROM CashState ORDER BY AccountingDate";
            GMDBResultSet Rs = null;
            int Dummy = 0;
            List<AccountDay> Days = new List<AccountDay>();

            if (!MDB.ExecuteQueryWithResult(qry, ref Rs, ref Dummy))
            {
                MessageBox.Show("Erreur execution requete " + qry);
                if (Rs is not null)
                {
                    Rs.Close();
                }
                return new AccountDay[0];
            }

            // DateTime.MinValue means no date is open yet. Example: rows (D1, 64), (D1, 1), (D2,
            // 72) give D1 not validated, because its second row lacks the 64 flag, and D2
            // validated.
            DateTime date = DateTime.MinValue;
            bool valide = true;
            while (!Rs.EOF)
            {
                var d = (DateTime)Rs.rdoColumns["AccountingDate"].Value;
                var s = (ECashStateStatus)Rs.rdoColumns["Status"].Value;
                if (d != date)
                {
                    if (date != DateTime.MinValue)
                    {
                        Days.Add(new AccountDay(date, valide));
                    }
                    date = d;
                    valide = true;
                }
                if (!s.HasFlag(ECashStateStatus.ecssvalid))
                {
                    valide = false;
                }
                Rs.MoveNext();
            }
            Rs.Close();
            // Adds the last open date, which the loop never reaches. An empty table leaves date at
            // MinValue and returns an empty array.
            if (date != DateTime.MinValue)
            {
                Days.Add(new AccountDay(date, valide));
            }
            return Days.ToArray();
        }

        
        private static String GetCompanyCode()
        {
            // Program.GPath must already be set by Program.InitUI. The database name comes from
            // the Database/GData key and is "GData" when that key is absent.
            string fileNam = Program.GPath + "\\Ini\\GData.ini";
            GConfig g = new GConfig(fileNam);
            string sBaseName = Helper.ConfigReadString(g, "Database", "GData", "GData");

            GMDB MDBCompany = new GMDB();
            if (!MDBCompany.Init(sBaseName))
            {
                MessageBox.Show("Erreur FindFirstCompanyCode - MDBCompany.Init");
                return null;
            }

            GMDBResultSet RsData = null;
            try
            {
                string CompanyQuery = "SELECT Code FROM Company";
                int recordsAffected = 0;
                if (!MDBCompany.ExecuteQueryWithResult(CompanyQuery, ref RsData, ref recordsAffected))
                {
                    MessageBox.Show("Erreur FindFirstCompanyCode - Select FROM Company");
                    MDBCompany.Dispose();
                    return null;
                }
                // With no Company row there is no code to build the accounting database name from.
                if (RsData.EOF)
                {
                    MessageBox.Show("Erreur FindFirstCompanyCode - No Company");
                    return null;
                }
                // Only the first Company row is used, and its code is trimmed before it becomes
                // part of the database name.
                return RsData.rdoColumns["Code"].Value.ToString().Trim();
            }
            finally
            {
                // Runs on every return path, so the company connection is only open for the time
                // of this lookup.
                if (RsData is not null)
                {
                    RsData.Close();
                }
                MDBCompany.Dispose();
            }
        }
    }
}

using System;
using System.Collections.Generic;
using System.Data.Odbc;

namespace Torvozo.Internationalization
{
    /// <summary>
    /// Keeps the text catalogue open. The catalogues (formerly one Access file "&lt;Assembly&gt;.mdb"
    /// per assembly) are the table LocalizedText of the database reached by the DSN TorvozoText,
    /// one row per file name, domain, number or key, and culture.
    /// </summary>
    public sealed class ResourceFileManager : IDisposable
    {
        private const string _cConnectionString = "DSN=TorvozoText";
        private static ResourceFileManager _myInstance;
        private OdbcConnection _connection;
        private bool _unavailable;

        private ResourceFileManager()
        {
        }

        public static ResourceFileManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new ResourceFileManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Reads the texts of one catalogue entry: culture name (Undefined for the fall-back) to text.
        /// Empty when the catalogue cannot be reached or holds no such entry.
        /// </summary>
        internal Dictionary<string, string> ReadTexts(string fileName, string domain, int number)
        {
            Dictionary<string, string> texts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            OdbcConnection connection = GetConnection();
            if (connection == null)
            {
                return texts;
            }
            using (OdbcCommand command = new OdbcCommand(
                "SELECT Culture, Text FROM LocalizedText WHERE lower(FileName) = lower(?) AND Domain = ? AND Number = ?", connection))
            {
                command.Parameters.AddWithValue("@file", fileName);
                command.Parameters.AddWithValue("@domain", domain);
                command.Parameters.AddWithValue("@number", number);
                using (OdbcDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        texts[reader.GetString(0).Trim()] = reader.IsDBNull(1) ? string.Empty : reader.GetString(1);
                    }
                }
            }
            return texts;
        }

        private OdbcConnection GetConnection()
        {
            if (_connection == null && !_unavailable)
            {
                try
                {
                    _connection = new OdbcConnection(_cConnectionString);
                    _connection.Open();
                }
                catch (Exception)
                {
                    // Without a catalogue every text shows its key or its default.
                    _connection = null;
                    _unavailable = true;
                }
            }
            return _connection;
        }

        /// <summary>
        /// Closes the catalogue; the next lookup opens it again.
        /// </summary>
        public void Dispose()
        {
            if (_connection != null)
            {
                _connection.Dispose();
                _connection = null;
            }
            _unavailable = false;
        }
    }
}

using System.Data.Odbc;
using Torvozo.Internationalization;
using Xunit;

namespace TorvoZo.Tests
{
    public class LocalizedTextTests
    {
        private const string _cFile = "TorvoZo.Tests.mdb";

        private static void Execute(string sql, params object[] values)
        {
            using (OdbcConnection connection = new OdbcConnection("DSN=TorvozoText"))
            using (OdbcCommand command = new OdbcCommand(sql, connection))
            {
                foreach (object value in values)
                {
                    command.Parameters.AddWithValue("?", value);
                }
                connection.Open();
                command.ExecuteNonQuery();
            }
        }

        [Fact]
        public void TextOfTheCurrentCultureElseOfEveryCultureElseTheDefault()
        {
            Execute("DELETE FROM LocalizedText WHERE FileName = ?", _cFile);
            Execute("INSERT INTO LocalizedText (FileName, Domain, Number, Culture, Text) VALUES (?, 'Login', 3, 'De', 'Benutzer')", _cFile);
            Execute("INSERT INTO LocalizedText (FileName, Domain, Number, Culture, Text) VALUES (?, 'Login', 4, 'Undefined', 'Password')", _cFile);
            try
            {
                LocalizedText.MyInstance.CurrentLocalizationCulture = LocalizedCultureEnum.De;

                Assert.Equal("Benutzer", LocalizedText.MyInstance.GetLocalizedText(_cFile, "Login", 3));
                Assert.Equal("Password", LocalizedText.MyInstance.GetLocalizedText(_cFile, "Login", 4));
                Assert.Equal("Login 5", LocalizedText.MyInstance.GetLocalizedText(_cFile, "Login", 5));
                Assert.Equal("Ok", LocalizedText.MyInstance.GetLocalizedText(_cFile, "CGL_Ok", null, "Ok"));
            }
            finally
            {
                Execute("DELETE FROM LocalizedText WHERE FileName = ?", _cFile);
            }
        }
    }
}

// Stand-in for CrystalDecisions.CrystalReports.Engine.ReportDocument (Crystal Reports engine): no
// report layout is rendered. The document keeps the report file, data source, parameters,
// formulas (its subreports' too) and selection formula it is given and lays them out as a plain listing, which the
// viewer shows and which is printed and exported (PDF or text) as it is.
// A report file holds, in plain text, the SQL command that gives the report's rows (its tables,
// links and fields; "{?Name}" stands for the value of parameter Name); an empty file has none.
// Unless it is handed its rows, the report reads them through the database logon it is given,
// keeping those that its selection formula selects, in the order of its sort fields.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Odbc;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Text.RegularExpressions;
using CrystalDecisions.Shared;

[assembly: InternalsVisibleTo("CrystalDecisions.Windows.Forms")]

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : Component
    {
        private readonly List<DataTable> _tables = new List<DataTable>();
        private readonly List<ReportDocument> _subreports = new List<ReportDocument>();
        private string _command = string.Empty;
        private string _connection;
        private bool _read;

        public ReportDocument()
        {
            SummaryInfo = new SummaryInfo();
            DataDefinition = new DataDefinition();
            ParameterFields = new ParameterFields();
            RecordSelectionFormula = string.Empty;
        }

        public string FileName { get; private set; }
        public SummaryInfo SummaryInfo { get; private set; }
        public DataDefinition DataDefinition { get; private set; }
        public ParameterFields ParameterFields { get; private set; }
        public string RecordSelectionFormula { get; set; }

        /// <summary>Takes the report file and the SQL command it holds.</summary>
        public virtual void Load(string filename)
        {
            if (!File.Exists(filename)) throw new LoadSaveReportException("Load report failed: " + filename);
            FileName = filename;
            _command = File.ReadAllText(filename).Trim();
        }

        /// <summary>The logon to the report's database: server is the ODBC DSN.</summary>
        public void SetDatabaseLogon(string user, string password, string server, string database)
        {
            _connection = "DSN=" + server;
            if (!string.IsNullOrEmpty(database)) _connection += ";DATABASE=" + database;
            if (!string.IsNullOrEmpty(user)) _connection += ";UID=" + user;
            if (!string.IsNullOrEmpty(password)) _connection += ";PWD=" + password;
        }

        /// <summary>Keeps the data to list: a DataSet (all tables), a DataTable, a DataView or a
        /// list of objects (their public properties become columns).</summary>
        public void SetDataSource(object dataSet)
        {
            _tables.Clear();
            _read = true;
            if (dataSet is DataSet) foreach (DataTable table in ((DataSet)dataSet).Tables) _tables.Add(table);
            else if (dataSet is DataTable) _tables.Add((DataTable)dataSet);
            else if (dataSet is DataView) _tables.Add(((DataView)dataSet).ToTable());
            else if (dataSet is IEnumerable) _tables.Add(ToTable((IEnumerable)dataSet));
        }

        private static DataTable ToTable(IEnumerable items)
        {
            DataTable table = new DataTable("Data");
            PropertyDescriptorCollection properties = null;
            foreach (object item in items)
            {
                if (properties == null)
                {
                    properties = TypeDescriptor.GetProperties(item);
                    foreach (PropertyDescriptor property in properties) table.Columns.Add(property.Name, typeof(object));
                }
                DataRow row = table.NewRow();
                foreach (PropertyDescriptor property in properties) row[property.Name] = property.GetValue(item) ?? DBNull.Value;
                table.Rows.Add(row);
            }
            return table;
        }

        /// <summary>The subreport named subreportName, whose formulas are listed after the report's own.</summary>
        public ReportDocument OpenSubreport(string subreportName)
        {
            foreach (ReportDocument subreport in _subreports)
                if (string.Equals(subreport.Name, subreportName, StringComparison.OrdinalIgnoreCase)) return subreport;
            ReportDocument added = new ReportDocument { Name = subreportName };
            _subreports.Add(added);
            return added;
        }

        public string Name { get; private set; }

        public void SetParameterValue(string name, object val)
        {
            ParameterField field = ParameterFields[name];
            if (field == null) ParameterFields.Add(field = new ParameterField { Name = name });
            SetCurrentValue(field, val);
        }

        /// <summary>Sets the parameter at index; parameters not named yet get "Parameter n".</summary>
        public void SetParameterValue(int index, object val)
        {
            while (ParameterFields.Count <= index) ParameterFields.Add(new ParameterField { Name = "Parameter" + (ParameterFields.Count + 1) });
            SetCurrentValue(ParameterFields[index], val);
        }

        private static void SetCurrentValue(ParameterField field, object val)
        {
            field.CurrentValues.Clear();
            field.CurrentValues.Add(new ParameterDiscreteValue { Value = val });
        }

        public void Close()
        {
            _tables.Clear();
            FileName = null;
        }

        /// <summary>Reads the rows of the report's command, once, unless rows were handed.</summary>
        private void ReadRows()
        {
            if (_read || _command.Length == 0 || _connection == null) return;
            _read = true;
            using (OdbcConnection connection = new OdbcConnection(_connection))
            using (OdbcCommand command = connection.CreateCommand())
            {
                string sql = ToSql(_command, command);
                if (!string.IsNullOrEmpty(RecordSelectionFormula))
                    sql += (Regex.IsMatch(sql, @"\bWHERE\b", RegexOptions.IgnoreCase) ? " AND (" : " WHERE (")
                           + ToSql(RecordSelectionFormula, command) + ")";
                List<string> order = new List<string>();
                foreach (SortField field in DataDefinition.SortFields)
                    order.Add(field.Field.Trim('{', '}') + (field.SortDirection == SortDirection.DescendingOrder ? " DESC" : ""));
                if (order.Count > 0) sql += " ORDER BY " + string.Join(", ", order.ToArray());
                command.CommandText = sql;
                DataTable table = new DataTable("Data");
                try
                {
                    connection.Open();
                    using (OdbcDataAdapter adapter = new OdbcDataAdapter(command)) adapter.Fill(table);
                }
                catch (OdbcException e)
                {
                    throw new DataSourceException("Failed to retrieve data from the database: " + e.Message);
                }
                _tables.Add(table);
            }
        }

        /// <summary>
        /// A formula as SQL: "{Table.Field}" is the column, "{?Name}" a parameter of command that takes
        /// the parameter's value, a text is in single quotes and the wildcards * and ? of a LIKE
        /// pattern are % and _.
        /// </summary>
        private string ToSql(string formula, OdbcCommand command)
        {
            StringBuilder sql = new StringBuilder();
            int i = 0;
            while (i < formula.Length)
            {
                char c = formula[i];
                if (c == '{')
                {
                    int end = formula.IndexOf('}', i);
                    string name = formula.Substring(i + 1, end - i - 1);
                    if (name.StartsWith("?"))
                    {
                        ParameterField field = ParameterFields[name.Substring(1)];
                        object value = field != null && field.CurrentValues.Count > 0 ? ((ParameterDiscreteValue)field.CurrentValues[0]).Value : null;
                        command.Parameters.AddWithValue("p" + command.Parameters.Count, value ?? DBNull.Value);
                        sql.Append('?');
                    }
                    else sql.Append(name);
                    i = end + 1;
                }
                else if (c == '\'' || c == '"')
                {
                    bool like = Regex.IsMatch(sql.ToString(), @"\bLIKE\s*$", RegexOptions.IgnoreCase);
                    StringBuilder text = new StringBuilder();
                    for (i++; i < formula.Length; i++)
                    {
                        if (formula[i] == c) { if (i + 1 < formula.Length && formula[i + 1] == c) i++; else break; }
                        char t = formula[i];
                        text.Append(t == '\'' ? "''" : like && t == '*' ? "%" : like && t == '?' ? "_" : t.ToString());
                    }
                    sql.Append('\'').Append(text).Append('\'');
                    i++;
                }
                else sql.Append(formula[i++]);
            }
            return sql.ToString();
        }

        // ------------------------------------------------------------ listing, print, export
        internal const int LinesPerPage = 60;

        /// <summary>The plain listing: title, parameters, formulas, selection, then each table.</summary>
        internal List<string> GetListing()
        {
            ReadRows();
            List<string> lines = new List<string>();
            lines.Add(!string.IsNullOrEmpty(SummaryInfo.ReportTitle) ? SummaryInfo.ReportTitle
                      : FileName != null ? Path.GetFileNameWithoutExtension(FileName) : string.Empty);
            lines.Add(string.Empty);
            foreach (ParameterField field in ParameterFields)
            {
                List<string> values = new List<string>();
                foreach (ParameterValue value in field.CurrentValues) values.Add(value.ToString());
                lines.Add(field.Name + ": " + string.Join(", ", values.ToArray()));
            }
            foreach (FormulaFieldDefinition formula in DataDefinition.FormulaFields)
                if (!string.IsNullOrEmpty(formula.Text)) lines.Add(formula.Name + " = " + formula.Text);
            if (!string.IsNullOrEmpty(RecordSelectionFormula)) lines.Add(RecordSelectionFormula);
            foreach (ReportDocument subreport in _subreports)
            {
                lines.Add(string.Empty);
                lines.Add(subreport.Name + ":");
                foreach (FormulaFieldDefinition formula in subreport.DataDefinition.FormulaFields)
                    if (!string.IsNullOrEmpty(formula.Text)) lines.Add("  " + formula.Name + " = " + formula.Text);
            }
            foreach (DataTable table in _tables)
            {
                lines.Add(string.Empty);
                int[] widths = new int[table.Columns.Count];
                for (int c = 0; c < widths.Length; c++)
                {
                    widths[c] = table.Columns[c].ColumnName.Length;
                    foreach (DataRow row in table.Rows) widths[c] = Math.Max(widths[c], Cell(row[c]).Length);
                }
                StringBuilder header = new StringBuilder();
                for (int c = 0; c < widths.Length; c++) header.Append(table.Columns[c].ColumnName.PadRight(widths[c] + 2));
                lines.Add(header.ToString().TrimEnd());
                lines.Add(new string('-', Math.Max(1, header.ToString().TrimEnd().Length)));
                foreach (DataRow row in table.Rows)
                {
                    StringBuilder line = new StringBuilder();
                    for (int c = 0; c < widths.Length; c++) line.Append(Cell(row[c]).PadRight(widths[c] + 2));
                    lines.Add(line.ToString().TrimEnd());
                }
            }
            return lines;
        }

        /// <summary>A field's text on one line: the lines of a multi-line field are joined by spaces.</summary>
        private static string Cell(object value)
        {
            return Regex.Replace(Convert.ToString(value), @"\s*[\r\n]+\s*", " ");
        }

        internal List<List<string>> GetPages()
        {
            List<string> lines = GetListing();
            List<List<string>> pages = new List<List<string>>();
            for (int i = 0; i < lines.Count; i += LinesPerPage)
                pages.Add(lines.GetRange(i, Math.Min(LinesPerPage, lines.Count - i)));
            return pages;
        }

        /// <summary>Prints pages startPageN..endPageN (0, 0 for all) of the listing.</summary>
        public virtual void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
            List<List<string>> pages = GetPages();
            int first = startPageN > 0 ? startPageN - 1 : 0;
            int last = endPageN > 0 ? Math.Min(endPageN, pages.Count) - 1 : pages.Count - 1;
            using (PrintDocument document = new PrintDocument())
            {
                document.DocumentName = GetListing()[0];
                document.PrinterSettings.Copies = (short)Math.Max(1, nCopies);
                document.PrinterSettings.Collate = collated;
                Print(document, pages, first, last);
            }
        }

        internal static void Print(PrintDocument document, List<List<string>> pages, int first, int last)
        {
            int page = first;
            // The printable width in points (the margin bounds are in hundredths of an inch).
            float width = document.DefaultPageSettings.Bounds.Width * 0.72f - 144f;
            using (Font font = new Font(FontFamily.GenericMonospace, FitSize(pages, width)))
            {
                document.PrintPage += (s, e) =>
                {
                    float y = e.MarginBounds.Top;
                    if (page < pages.Count)
                        foreach (string line in pages[page])
                        {
                            e.Graphics.DrawString(line, font, Brushes.Black, e.MarginBounds.Left, y);
                            y += font.GetHeight(e.Graphics);
                        }
                    page++;
                    e.HasMorePages = page <= last;
                };
                if (first <= last) document.Print();
            }
        }

        /// <summary>The size of a monospace font (at most 9 points) whose widest line of the pages fits width points.</summary>
        internal static float FitSize(List<List<string>> pages, float width)
        {
            int longest = 1;
            foreach (List<string> page in pages)
                foreach (string line in page) longest = Math.Max(longest, line.Length);
            return Math.Max(4f, Math.Min(9f, width / (0.6f * longest)));
        }

        public virtual void ExportToDisk(ExportFormatType formatType, string fileName)
        {
            if (formatType == ExportFormatType.PortableDocFormat) WritePdf(fileName, GetPages());
            else File.WriteAllLines(fileName, GetListing().ToArray(), Encoding.UTF8);
        }

        public virtual void Export(ExportOptions options)
        {
            DiskFileDestinationOptions destination = options.ExportDestinationOptions as DiskFileDestinationOptions;
            if (options.ExportDestinationType != ExportDestinationType.DiskFile || destination == null)
                throw new NotSupportedException("Only disk file export is available.");
            ExportToDisk(options.ExportFormatType, destination.DiskFileName);
        }

        /// <summary>Writes the pages as a PDF of Courier text, one A4 page per listing page, its widest line fitting the page.</summary>
        internal static void WritePdf(string fileName, List<List<string>> pages)
        {
            if (pages.Count == 0) pages.Add(new List<string>());
            Encoding latin1 = Encoding.GetEncoding(28591);
            List<string> objects = new List<string>();
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            StringBuilder kids = new StringBuilder();
            for (int i = 0; i < pages.Count; i++) kids.Append(4 + 2 * i).Append(" 0 R ");
            objects.Add("<< /Type /Pages /Kids [" + kids + "] /Count " + pages.Count + " >>");
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            foreach (List<string> page in pages)
            {
                float size = FitSize(pages, 515f);
                StringBuilder content = new StringBuilder(string.Format(System.Globalization.CultureInfo.InvariantCulture, "BT /F1 {0:0.##} Tf {1:0.##} TL 40 800 Td\n", size, size * 11f / 9f));
                foreach (string line in page)
                {
                    StringBuilder text = new StringBuilder();
                    foreach (char ch in line)
                    {
                        // WinAnsiEncoding has the euro sign at 128.
                        char c = ch == '\u20ac' ? '\u0080' : ch > 255 ? '?' : ch;
                        if (c == '(' || c == ')' || c == '\\') text.Append('\\');
                        text.Append(c);
                    }
                    content.Append('(').Append(text).Append(") Tj T*\n");
                }
                content.Append("ET");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (objects.Count + 2) + " 0 R >>");
                objects.Add("<< /Length " + latin1.GetByteCount(content.ToString()) + " >>\nstream\n" + content + "\nendstream");
            }
            using (FileStream stream = new FileStream(fileName, FileMode.Create))
            {
                List<long> offsets = new List<long>();
                Action<string> write = s => { byte[] bytes = latin1.GetBytes(s); stream.Write(bytes, 0, bytes.Length); };
                write("%PDF-1.4\n");
                for (int i = 0; i < objects.Count; i++)
                {
                    offsets.Add(stream.Position);
                    write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
                }
                long xref = stream.Position;
                StringBuilder table = new StringBuilder("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
                foreach (long offset in offsets) table.Append(offset.ToString("0000000000")).Append(" 00000 n \n");
                table.Append("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
                write(table.ToString());
            }
        }
    }

    public class SummaryInfo
    {
        public string ReportTitle { get; set; }
    }

    public class FormulaFieldDefinition
    {
        public string Name { get; internal set; }
        public string Text { get; set; }
    }

    public class FormulaFieldDefinitions : CollectionBase
    {
        public FormulaFieldDefinition this[int index] { get { return (FormulaFieldDefinition)List[index]; } }

        /// <summary>The formula named name; a formula not met yet is added.</summary>
        public FormulaFieldDefinition this[string name]
        {
            get
            {
                foreach (FormulaFieldDefinition formula in List)
                    if (string.Equals(formula.Name, name, StringComparison.OrdinalIgnoreCase)) return formula;
                FormulaFieldDefinition added = new FormulaFieldDefinition { Name = name };
                List.Add(added);
                return added;
            }
        }
    }

    /// <summary>A field the rows are sorted on, named as a formula names it: "{Table.Field}".</summary>
    public class SortField
    {
        public string Field { get; set; }
        public SortDirection SortDirection { get; set; }
    }

    public class SortFields : CollectionBase
    {
        public SortField this[int index] { get { return (SortField)List[index]; } }
        public int Add(SortField field) { return List.Add(field); }
    }

    public class DataDefinition
    {
        public DataDefinition() { FormulaFields = new FormulaFieldDefinitions(); SortFields = new SortFields(); }
        public FormulaFieldDefinitions FormulaFields { get; private set; }
        public SortFields SortFields { get; private set; }
    }

    public class LoadSaveReportException : Exception
    {
        public LoadSaveReportException(string message) : base(message) { }
    }

    public class DataSourceException : Exception
    {
        public DataSourceException(string message) : base(message) { }
    }
}

namespace CrystalDecisions.ReportSource
{
    using CrystalDecisions.CrystalReports.Engine;

    /// <summary>A report that a report cache can hold.</summary>
    public interface ICachedReport
    {
        bool IsCacheable { get; set; }
        bool ShareDBLogonInfo { get; set; }
        TimeSpan CacheTimeOut { get; set; }
        ReportDocument CreateReport();
        string GetCustomizedCacheKey(RequestContext request);
    }

    public static class CachedReportConstants
    {
        public static readonly TimeSpan DEFAULT_TIMEOUT = TimeSpan.FromMinutes(6);
    }
}

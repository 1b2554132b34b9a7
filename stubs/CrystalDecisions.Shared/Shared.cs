// Stand-in for CrystalDecisions.Shared (Crystal Reports shared types): export options and
// destinations, and the parameter fields with their current values.
using System;
using System.Collections;

namespace CrystalDecisions.Shared
{
    public enum ExportFormatType { NoFormat, CrystalReport, RichText, WordForWindows, Excel, PortableDocFormat, HTML32, HTML40, ExcelRecord, Text, CharacterSeparatedValues, TabSeperatedText }
    public enum ExportDestinationType { NoDestination, DiskFile, ExchangeFolder, MicrosoftMail }
    public enum SortDirection { AscendingOrder, DescendingOrder }

    public interface IExportFormatOptions { }
    public interface IExportDestinationOptions { }

    public class PdfRtfWordFormatOptions : IExportFormatOptions
    {
        public bool UsePageRange { get; set; }
        public int FirstPageNumber { get; set; }
        public int LastPageNumber { get; set; }
    }

    public class DiskFileDestinationOptions : IExportDestinationOptions
    {
        public string DiskFileName { get; set; }
    }

    public class ExportOptions
    {
        public IExportFormatOptions ExportFormatOptions { get; set; }
        public IExportDestinationOptions ExportDestinationOptions { get; set; }
        public ExportDestinationType ExportDestinationType { get; set; }
        public ExportFormatType ExportFormatType { get; set; }

        public static PdfRtfWordFormatOptions CreatePdfRtfWordFormatOptions() { return new PdfRtfWordFormatOptions(); }
        public static DiskFileDestinationOptions CreateDiskFileDestinationOptions() { return new DiskFileDestinationOptions(); }
    }

    public abstract class ParameterValue { }

    public class ParameterDiscreteValue : ParameterValue
    {
        public object Value { get; set; }
        public override string ToString() { return Convert.ToString(Value); }
    }

    public class ParameterValues : CollectionBase
    {
        public ParameterValue this[int index] { get { return (ParameterValue)List[index]; } }
        public int Add(ParameterValue value) { return List.Add(value); }
        public void Add(object value) { List.Add(new ParameterDiscreteValue { Value = value }); }
    }

    public class ParameterField
    {
        public ParameterField() { CurrentValues = new ParameterValues(); }
        public string Name { get; set; }
        public ParameterValues CurrentValues { get; private set; }
    }

    public class ParameterFields : CollectionBase
    {
        public ParameterField this[int index] { get { return (ParameterField)List[index]; } }

        /// <summary>The field named name, or null.</summary>
        public ParameterField this[string name]
        {
            get
            {
                foreach (ParameterField field in List)
                    if (string.Equals(field.Name, name, StringComparison.OrdinalIgnoreCase)) return field;
                return null;
            }
        }

        public int Add(ParameterField field) { return List.Add(field); }
    }

    /// <summary>Request handed to a cached report for its cache key.</summary>
    public class RequestContext
    {
    }
}

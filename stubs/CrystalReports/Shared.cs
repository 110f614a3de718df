// Stand-in for CrystalDecisions.Shared (part of a plain stand-in for the report renderer): parameter
// fields and values, table logon and connection info, export options and the enums the program uses.
namespace CrystalDecisions.Shared
{
    using System;
    using System.Collections;
    using System.Collections.Generic;

    public enum ParameterValueKind { NumberParameter, CurrencyParameter, BooleanParameter, DateParameter, StringParameter }
    public enum FieldValueType
    {
        Int8sField, Int8uField, Int16sField, Int16uField, Int32sField, Int32uField, NumberField, CurrencyField,
        BooleanField, DateField, TimeField, StringField, DateTimeField, UnknownField
    }
    public enum PaperSize { DefaultPaperSize }
    public enum PaperOrientation { DefaultPaperOrientation, Portrait, Landscape }
    public enum ReportObjectKind { FieldObject, TextObject }
    public enum ExportFormatType
    {
        CrystalReport, RichText, WordForWindows, Excel, PortableDocFormat, HTML32, HTML40, ExcelRecord, Text,
        CharacterSeparatedValues, TabSeperatedText, EditableRTF, Xml, ExcelWorkbook
    }
    public enum CsvExportMode { Standard, Legacy }
    public enum CsvExportSectionsOption { Export, ExportIsolated, DoNotExport }

    public class CrystalReportsException : Exception
    {
        public CrystalReportsException(string Message, Exception InnerException = null) : base(Message, InnerException)
        {
        }
    }

    public class ParameterValue
    {
    }

    public class ParameterDiscreteValue : ParameterValue
    {
        public object Value { get; set; }

        public override string ToString()
        {
            return Convert.ToString(Value);
        }
    }

    public class ParameterValues : IEnumerable
    {
        private readonly List<ParameterValue> m_List = new List<ParameterValue>();

        public int Count
        {
            get { return m_List.Count; }
        }

        public ParameterValue this[int Index]
        {
            get { return m_List[Index]; }
        }

        public void Add(ParameterValue Value)
        {
            m_List.Add(Value);
        }

        public void Clear()
        {
            m_List.Clear();
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class ParameterField
    {
        private readonly ParameterValues m_DefaultValues = new ParameterValues();
        private readonly ParameterValues m_CurrentValues = new ParameterValues();

        public string Name { get; set; }
        /// <summary>The subreport the parameter belongs to; empty for the main report.</summary>
        public string ReportName { get; set; }
        public string PromptText { get; set; }
        public string ParameterFieldName { get; set; }
        public ParameterValueKind ParameterValueType { get; set; }

        public ParameterValues DefaultValues
        {
            get { return m_DefaultValues; }
        }

        public ParameterValues CurrentValues
        {
            get { return m_CurrentValues; }
        }
    }

    /// <summary>
    /// There is no Add here, so a ParameterFields built by this stub stays empty and the Listing
    /// has no Parameter lines, while the Crystal Reports collection also lets the program add
    /// fields.
    /// </summary>
    public class ParameterFields : IEnumerable
    {
        private readonly List<ParameterField> m_List = new List<ParameterField>();

        public int Count
        {
            get { return m_List.Count; }
        }

        public ParameterField this[int Index]
        {
            get { return m_List[Index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class NameValuePair2
    {
        public NameValuePair2(object Name, object Value)
        {
            this.Name = Name;
            this.Value = Value;
        }

        public object Name { get; set; }
        public object Value { get; set; }
    }

    public class NameValuePairs2 : IEnumerable
    {
        private readonly List<NameValuePair2> m_List = new List<NameValuePair2>();

        public void Add(NameValuePair2 Pair)
        {
            m_List.Add(Pair);
        }

        /// <summary>The first pair with the name, or Nothing.</summary>
        public NameValuePair2 LookupNameValuePair(object Name)
        {
            return m_List.Find(p => Equals(Convert.ToString(p.Name), Convert.ToString(Name)));
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class DbConnectionAttributes
    {
        private readonly NameValuePairs2 m_Collection = new NameValuePairs2();

        public NameValuePairs2 Collection
        {
            get { return m_Collection; }
        }
    }

    public class ConnectionInfo
    {
        private readonly DbConnectionAttributes m_Attributes = new DbConnectionAttributes();

        public string ServerName { get; set; }
        public string DatabaseName { get; set; }
        public string UserID { get; set; }
        public string Password { get; set; }
        public bool IntegratedSecurity { get; set; }

        public DbConnectionAttributes Attributes
        {
            get { return m_Attributes; }
        }
    }

    public class TableLogOnInfo
    {
        private readonly ConnectionInfo m_ConnectionInfo = new ConnectionInfo();

        public ConnectionInfo ConnectionInfo
        {
            get { return m_ConnectionInfo; }
        }
    }

    public abstract class ExportFormatOptions
    {
    }

    public class CharacterSeparatedValuesFormatOptions : ExportFormatOptions
    {
        public string Delimiter { get; set; }
        public string SeparatorText { get; set; }
        public CsvExportMode ExportMode { get; set; }
        public CsvExportSectionsOption ReportSectionsOption { get; set; }
        public CsvExportSectionsOption GroupSectionsOption { get; set; }
    }

    public class PdfFormatOptions : ExportFormatOptions
    {
        public bool CreateBookmarksFromGroupTree { get; set; }
    }

    public class ExcelDataOnlyFormatOptions : ExportFormatOptions
    {
        public bool ExportImages { get; set; }
        public bool ExportObjectFormatting { get; set; }
        public bool ExportPageHeaderAndPageFooter { get; set; }
        public bool MaintainColumnAlignment { get; set; }
        public bool MaintainRelativeObjectPosition { get; set; }
        public bool ShowGroupOutlines { get; set; }
        public bool SimplifyPageHeaders { get; set; }
        public bool UseWorksheetFunctionsForSummaries { get; set; }
    }

    public class ExportOptions
    {
        public ExportFormatType ExportFormatType { get; set; }
        public ExportFormatOptions ExportFormatOptions { get; set; }
    }

    public class ReportPageRequestContext
    {
    }

    public class ExportRequestContext : ReportPageRequestContext
    {
        public ExportOptions ExportInfo { get; set; }
    }
}

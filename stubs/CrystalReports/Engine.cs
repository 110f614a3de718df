// Stand-in for CrystalDecisions.CrystalReports.Engine, a plain stand-in for the report renderer: a
// report document takes its file path (Load), selection formula, parameter values and table logons, and
// an export writes a plain text file listing them; the layout inside a .rpt file is not read, so a
// loaded report has no tables, parameters or subreports of its own.
namespace CrystalDecisions.CrystalReports.Engine
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;
    using CrystalDecisions.ReportAppServer.ClientDoc;
    using CrystalDecisions.Shared;

    public class EngineException : CrystalReportsException
    {
        public EngineException(string Message, Exception InnerException = null) : base(Message, InnerException)
        {
        }
    }

    public class LoadSaveReportException : EngineException
    {
        public LoadSaveReportException(string Message, Exception InnerException = null) : base(Message, InnerException)
        {
        }
    }

    public class ReportDocument : IDisposable
    {
        private readonly Database m_Database = new Database();
        private readonly ParameterFields m_ParameterFields = new ParameterFields();
        private readonly Subreports m_Subreports = new Subreports();
        private readonly ReportOptions m_ReportOptions = new ReportOptions();
        private readonly PrintOptions m_PrintOptions = new PrintOptions();
        private readonly ReportDefinition m_ReportDefinition = new ReportDefinition();
        private ReportClientDocument m_ClientDocument;
        private string m_FileName;

        public ReportDocument()
        {
            RecordSelectionFormula = "";
        }

        /// <summary>Takes the report file; a missing file throws LoadSaveReportException.</summary>
        public void Load(string filename)
        {
            if (!File.Exists(filename)) throw new LoadSaveReportException("Load report failed.", new FileNotFoundException(filename));
            m_FileName = Path.GetFullPath(filename);
        }

        public string RecordSelectionFormula { get; set; }

        public ReportOptions ReportOptions
        {
            get { return m_ReportOptions; }
        }

        public PrintOptions PrintOptions
        {
            get { return m_PrintOptions; }
        }

        public Database Database
        {
            get { return m_Database; }
        }

        public ParameterFields ParameterFields
        {
            get { return m_ParameterFields; }
        }

        public Subreports Subreports
        {
            get { return m_Subreports; }
        }

        public ReportDefinition ReportDefinition
        {
            get { return m_ReportDefinition; }
        }

        /// <summary>The print and export controller of the document.</summary>
        public ReportClientDocument ReportClientDocument
        {
            get { return m_ClientDocument ?? (m_ClientDocument = new ReportClientDocument(this)); }
        }

        /// <summary>Drops fetched data; the stand-in holds none.</summary>
        public void Refresh()
        {
        }

        /// <summary>Checks the tables against their databases; the stand-in's report has no tables.</summary>
        public void VerifyDatabase()
        {
        }

        public void Close()
        {
            // Close only forgets the file name: the tables, parameters, options and client
            // document stay as they were, and a later Listing shows an empty Report line, whereas
            // Crystal Reports unloads the report.
            m_FileName = null;
        }

        public void Dispose()
        {
            Close();
        }

        /// <summary>The plain rendering: the report file, its selection formula, parameter values and table logons.</summary>
        internal string Listing(string Format)
        {
            StringBuilder text = new StringBuilder();
            text.AppendLine("Report: " + m_FileName);
            text.AppendLine("Format: " + Format);
            text.AppendLine("Selection: " + RecordSelectionFormula);
            foreach (ParameterField field in m_ParameterFields)
            {
                List<string> values = new List<string>();
                foreach (ParameterValue value in field.CurrentValues) values.Add(Convert.ToString(value));
                text.AppendLine("Parameter " + field.Name + (string.IsNullOrEmpty(field.ReportName) ? "" : " (" + field.ReportName + ")") + ": " + string.Join(", ", values));
            }
            foreach (Table table in m_Database.Tables)
                text.AppendLine("Table " + table.Name + ": " + table.LogOnInfo.ConnectionInfo.ServerName + " / " + table.LogOnInfo.ConnectionInfo.DatabaseName);
            return text.ToString();
        }

        internal string FileName
        {
            get { return m_FileName; }
        }
    }

    public class ReportOptions
    {
        public bool EnableSaveDataWithReport { get; set; }
        public bool EnableUseIndexForSpeed { get; set; }
    }

    /// <summary>Page setup; the content size is in twips (US letter with half-inch margins).</summary>
    public class PrintOptions
    {
        public PrintOptions()
        {
            // The content size is fixed here at 14400 by 10800 twips (10 by 7.5 inches, at 1440
            // twips an inch), whatever report is loaded or printer is named, while Crystal Reports
            // takes these values from the report's own page setup.
            PageContentHeight = 10 * 1440;
            PageContentWidth = 15 * 1440 / 2;
        }

        public bool NoPrinter { get; set; }
        public string PrinterName { get; set; } = "";
        public PaperSize PaperSize { get; set; }
        public PaperOrientation PaperOrientation { get; set; }
        public bool DissociatePageSizeAndPrinterPaperSize { get; set; }
        public int PageContentHeight { get; set; }
        public int PageContentWidth { get; set; }
    }

    public class Database
    {
        private readonly Tables m_Tables = new Tables();

        public Tables Tables
        {
            get { return m_Tables; }
        }
    }

    public class Tables : IEnumerable
    {
        private readonly List<Table> m_List = new List<Table>();

        public int Count
        {
            get { return m_List.Count; }
        }

        public Table this[int Index]
        {
            get { return m_List[Index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class Table
    {
        private readonly DatabaseFieldDefinitions m_Fields = new DatabaseFieldDefinitions();
        private TableLogOnInfo m_LogOnInfo = new TableLogOnInfo();

        public string Name { get; set; }
        public string Location { get; set; }

        public TableLogOnInfo LogOnInfo
        {
            get { return m_LogOnInfo; }
        }

        public DatabaseFieldDefinitions Fields
        {
            get { return m_Fields; }
        }

        /// <summary>Makes the logon the table's connection.</summary>
        public void ApplyLogOnInfo(TableLogOnInfo logonInfo)
        {
            m_LogOnInfo = logonInfo;
        }
    }

    public class FieldDefinition
    {
        public string Name { get; set; }
        /// <summary>The field's name in formula form, such as {Table.Field}.</summary>
        public string FormulaName { get; set; }
    }

    public class DatabaseFieldDefinition : FieldDefinition
    {
        public FieldValueType ValueType { get; set; }
    }

    public class FormulaFieldDefinition : FieldDefinition
    {
        public string Text { get; set; }
    }

    public class SummaryFieldDefinition : FieldDefinition
    {
    }

    public class ParameterFieldDefinition : FieldDefinition
    {
    }

    public class DatabaseFieldDefinitions : IEnumerable
    {
        private readonly List<DatabaseFieldDefinition> m_List = new List<DatabaseFieldDefinition>();

        public int Count
        {
            get { return m_List.Count; }
        }

        public DatabaseFieldDefinition this[int Index]
        {
            get { return m_List[Index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class Subreports : IEnumerable
    {
        private readonly List<ReportDocument> m_List = new List<ReportDocument>();

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class ReportDefinition
    {
        private readonly ReportObjects m_ReportObjects = new ReportObjects();

        public ReportObjects ReportObjects
        {
            get { return m_ReportObjects; }
        }
    }

    public class ReportObject
    {
        public string Name { get; set; }
        public ReportObjectKind Kind { get; set; }
    }

    public class FieldObject : ReportObject
    {
        public FieldDefinition DataSource { get; set; }
    }

    public class ReportObjects : IEnumerable
    {
        private readonly List<ReportObject> m_List = new List<ReportObject>();

        /// <summary>The object with the name, or Nothing.</summary>
        public ReportObject this[string Name]
        {
            get { return m_List.Find(o => o.Name == Name); }
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }
}

namespace CrystalDecisions.CrystalReports.Engine.Migration
{
    using CrystalDecisions.ReportAppServer.ReportDefModel;
    using CrystalDecisions.Shared;

    public static class PrintOptionsConverter
    {
        public static CrPaperSizeEnum DNETPaperSizeToEROMPaperSize(PaperSize PaperSize)
        {
            return (CrPaperSizeEnum)(int)PaperSize;
        }
    }
}

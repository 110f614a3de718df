// Stand-in for the CrystalDecisions.ReportAppServer assemblies (part of a plain stand-in for the report
// renderer): the print output controller with its print and export options. Export returns the report's
// plain text listing; printing is accepted and prints nothing, since there is no print engine here.
namespace CrystalDecisions.ReportAppServer.ReportDefModel
{
    public enum CrPaperOrientationEnum { crPaperOrientationDefault, crPaperOrientationPortrait, crPaperOrientationLandscape }
    public enum CrPrinterDuplexEnum { crPrinterDuplexDefault }
    public enum CrPaperSourceEnum { crPaperSourceAuto }
    public enum CrPaperSizeEnum { crPaperSizeDefault }
    public enum CrReportExportFormatEnum { crReportExportFormatPDF, crReportExportFormatCharacterSeparatedValues }

    public interface ISCRPrintOptions
    {
        object Clone(bool DeepClone);
        CrPaperOrientationEnum PaperOrientation { get; set; }
    }

    public interface PrintOptions : ISCRPrintOptions
    {
    }

    public class PrintOptionsClass : PrintOptions
    {
        public CrPaperOrientationEnum PaperOrientation { get; set; }

        public object Clone(bool DeepClone)
        {
            return new PrintOptionsClass { PaperOrientation = PaperOrientation };
        }
    }

    public interface ExportOptions
    {
        CrReportExportFormatEnum ExportFormatType { get; set; }
        object FormatOptions { get; set; }
    }

    public class ExportOptionsClass : ExportOptions
    {
        public CrReportExportFormatEnum ExportFormatType { get; set; }
        public object FormatOptions { get; set; }
    }

    public interface CharacterSeparatedValuesExportFormatOptions
    {
        string Delimiter { get; set; }
        string Separator { get; set; }
    }

    public class CharacterSeparatedValuesExportFormatOptionsClass : CharacterSeparatedValuesExportFormatOptions
    {
        public string Delimiter { get; set; }
        public string Separator { get; set; }
    }

    public interface PDFExportFormatOptions
    {
        bool CreateBookmarksFromGroupTree { get; set; }
    }

    public class PDFExportFormatOptionsClass : PDFExportFormatOptions
    {
        public bool CreateBookmarksFromGroupTree { get; set; }
    }
}

namespace CrystalDecisions.ReportAppServer.CommonObjectModel
{
    public interface ByteArray
    {
        byte[] ByteArray { get; }
    }

    internal class ByteArrayClass : ByteArray
    {
        private readonly byte[] m_Bytes;

        internal ByteArrayClass(byte[] Bytes)
        {
            m_Bytes = Bytes;
        }

        byte[] ByteArray.ByteArray
        {
            get { return m_Bytes; }
        }
    }
}

namespace CrystalDecisions.ReportAppServer.Controllers
{
    using System.Collections.Generic;
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.ReportAppServer.CommonObjectModel;
    using CrystalDecisions.ReportAppServer.ReportDefModel;

    public interface ISCRPrintReportOptions
    {
        string PrinterName { get; set; }
        CrPrinterDuplexEnum PrinterDuplex { get; set; }
        int NumberOfCopies { get; set; }
        bool Collated { get; set; }
        CrPaperSizeEnum PaperSize { get; set; }
        CrPaperSourceEnum PaperSource { get; set; }
        void RemoveAllPrinterPageRanges();
        void AddPrinterPageRange(int StartPageN, int EndPageN);
    }

    public interface PrintReportOptions : ISCRPrintReportOptions
    {
    }

    public class PrintReportOptionsClass : PrintReportOptions
    {
        private readonly List<int[]> m_PageRanges = new List<int[]>();

        public string PrinterName { get; set; }
        public CrPrinterDuplexEnum PrinterDuplex { get; set; }
        public int NumberOfCopies { get; set; }
        public bool Collated { get; set; }
        public CrPaperSizeEnum PaperSize { get; set; }
        public CrPaperSourceEnum PaperSource { get; set; }

        public void RemoveAllPrinterPageRanges()
        {
            m_PageRanges.Clear();
        }

        public void AddPrinterPageRange(int StartPageN, int EndPageN)
        {
            m_PageRanges.Add(new[] { StartPageN, EndPageN });
        }
    }

    public interface ISCRPrintOutputController
    {
        object GetPrintOptions();
        void ModifyPrintOptions(ReportDefModel.PrintOptions newVal);
        void ModifyPaperOrientation(CrPaperOrientationEnum newVal);
        void ModifyUserPaperSize(int Height, int Width);
        void PrintReport(PrintReportOptions PrintReportOptions);
        ByteArray ExportEx(ReportDefModel.ExportOptions ExportOptions);
    }

    public interface PrintOutputController : ISCRPrintOutputController
    {
    }

    internal class PrintOutputControllerClass : PrintOutputController
    {
        private readonly ReportDocument m_Document;
        private ReportDefModel.PrintOptions m_PrintOptions = new PrintOptionsClass();
        private System.Drawing.Size m_UserPaperSize;

        internal PrintOutputControllerClass(ReportDocument Document)
        {
            m_Document = Document;
        }

        public object GetPrintOptions()
        {
            return m_PrintOptions;
        }

        public void ModifyPrintOptions(ReportDefModel.PrintOptions newVal)
        {
            m_PrintOptions = newVal;
        }

        public void ModifyPaperOrientation(CrPaperOrientationEnum newVal)
        {
            m_PrintOptions.PaperOrientation = newVal;
        }

        /// <summary>Sets a user paper size in twips for the next print.</summary>
        public void ModifyUserPaperSize(int Height, int Width)
        {
            // The size is only stored: nothing in this stub reads it back, so it changes neither
            // printing nor export, unlike the real controller, which uses it as the paper size.
            m_UserPaperSize = new System.Drawing.Size(Width, Height);
        }

        /// <summary>There is no print engine here: the job is accepted and nothing is printed.</summary>
        public void PrintReport(PrintReportOptions PrintReportOptions)
        {
        }

        public ByteArray ExportEx(ReportDefModel.ExportOptions ExportOptions)
        {
            // The requested format only names itself on the listing's Format line, and
            // FormatOptions is not read, so the bytes are the same UTF-8 text whatever format is
            // asked for, while the real engine returns a file in that format.
            return new ByteArrayClass(System.Text.Encoding.UTF8.GetBytes(m_Document.Listing(ExportOptions.ExportFormatType.ToString())));
        }
    }
}

namespace CrystalDecisions.ReportAppServer.ClientDoc
{
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.ReportAppServer.Controllers;

    public class ReportClientDocument
    {
        private readonly PrintOutputController m_PrintOutputController;

        internal ReportClientDocument(ReportDocument Document)
        {
            m_PrintOutputController = new PrintOutputControllerClass(Document);
        }

        public PrintOutputController PrintOutputController
        {
            get { return m_PrintOutputController; }
        }
    }
}

// Stand-in for CrystalDecisions.Windows.Forms (part of a plain stand-in for the report renderer): the
// report viewer shows its report as one page listing the report file, selection formula, parameter
// values and table logons, in the control layout the program looks into: a tool strip, and a page view
// holding a tab control with a document tab that holds the page control.
namespace CrystalDecisions.Windows.Forms
{
    using System;
    using System.Drawing;
    using System.IO;
    using System.Windows.Forms;
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;

    public enum PrintMode { PrintToPrinter, PdfExport, ActiveX }
    public enum ToolPanelViewType { None, GroupTree, ParameterPanel }
    public enum ObjectType { FieldObject, FormulaFieldObject, SummaryFieldObject, ParameterFieldObject, TextObject }

    public delegate void PageMouseEventHandler(object sender, PageMouseEventArgs e);
    public delegate void ExceptionEventHandler(object source, ExceptionEventArgs e);
    public delegate void ViewerEventHandler(object source, ViewerEventArgs e);

    /// <summary>The report object under the mouse.</summary>
    public class ObjectInfo
    {
        public string Name { get; set; }
        public string Text { get; set; }
        public string GroupNamePath { get; set; }
        public ObjectType ObjectType { get; set; }
    }

    public class PageMouseEventArgs : EventArgs
    {
        public PageMouseEventArgs(ObjectInfo ObjectInfo)
        {
            this.ObjectInfo = ObjectInfo;
        }

        /// <summary>Nothing where no report object is under the mouse.</summary>
        public ObjectInfo ObjectInfo { get; private set; }
    }

    public class ExceptionEventArgs : EventArgs
    {
        public ExceptionEventArgs(Exception Exception)
        {
            this.Exception = Exception;
        }

        public Exception Exception { get; private set; }
        public bool Handled { get; set; }
    }

    public class ViewerEventArgs : EventArgs
    {
        public bool Handled { get; set; }
    }

    /// <summary>The document shown, which exports itself as its plain listing.</summary>
    public class MainReportDocument
    {
        private readonly ReportDocument m_Document;

        internal MainReportDocument(ReportDocument Document)
        {
            m_Document = Document;
        }

        public void Export(ExportRequestContext reqContext, string FileName)
        {
            File.WriteAllText(FileName, m_Document.Listing(reqContext.ExportInfo.ExportFormatType.ToString()));
        }
    }

    /// <summary>The active document of a page view.</summary>
    public class ReportDocumentView
    {
        private readonly ReportDocument m_Document;

        internal ReportDocumentView(ReportDocument Document)
        {
            m_Document = Document;
        }

        /// <summary>The context of the page shown; the single listing page needs nothing from it.</summary>
        public void GetRequestContext(ReportPageRequestContext reqContext)
        {
        }

        public MainReportDocument GetMainDocument()
        {
            return new MainReportDocument(m_Document);
        }
    }

    /// <summary>Draws its page: the report's listing.</summary>
    public class PageControl : Control
    {
        internal float Zoom = 1f;

        public PageControl()
        {
            BackColor = Color.White;
            SetStyle(ControlStyles.ResizeRedraw, true);
        }

        public object PageObject { get; internal set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (PageObject == null) return;
            using (Font font = new Font(Font.FontFamily, Font.Size * Zoom))
                e.Graphics.DrawString((string)PageObject, font, Brushes.Black, new RectangleF(8, 8, Width - 16, Height - 16));
        }
    }

    public class DocumentControl : TabPage
    {
    }

    public class PageView : Control
    {
        internal readonly PageControl Page = new PageControl { Dock = DockStyle.Fill };
        internal ReportDocument Document;

        public PageView()
        {
            TabControl tabs = new TabControl { Dock = DockStyle.Fill };
            DocumentControl tab = new DocumentControl { Text = "Main Report" };
            tab.Controls.Add(Page);
            tabs.TabPages.Add(tab);
            Controls.Add(tabs);
        }

        public int ActiveViewIndex
        {
            get { return 0; }
        }

        public ReportDocumentView GetActiveDocument()
        {
            return new ReportDocumentView(Document);
        }
    }

    public class CrystalReportViewer : UserControl
    {
        private readonly ToolStrip m_ToolStrip = new ToolStrip { Dock = DockStyle.Top };
        private readonly ToolStripButton m_PrintButton = new ToolStripButton("Print") { ToolTipText = "Print Report" };
        private readonly PageView m_PageView = new PageView { Dock = DockStyle.Fill };
        private object m_ReportSource;

        public event PageMouseEventHandler ClickPage;
        public event PageMouseEventHandler DoubleClickPage;
        /// <summary>Raised for a failure of the report engine; the listing does not fail.</summary>
        public event ExceptionEventHandler Error;
        public event ViewerEventHandler ReportRefresh;

        public CrystalReportViewer()
        {
            ToolStripButton export = new ToolStripButton("Export") { ToolTipText = "Export Report" };
            export.Click += (s, e) => ExportReport();
            m_PrintButton.Click += (s, e) => PrintReport();
            m_ToolStrip.Items.Add(m_PrintButton);
            m_ToolStrip.Items.Add(export);
            m_PageView.Page.MouseClick += (s, e) => { if (ClickPage != null) ClickPage(this, new PageMouseEventArgs(null)); };
            m_PageView.Page.MouseDoubleClick += (s, e) => { if (DoubleClickPage != null) DoubleClickPage(this, new PageMouseEventArgs(null)); };
            Controls.Add(m_PageView);
            Controls.Add(m_ToolStrip);
            DisplayToolbar = true;
            DisplayStatusBar = true;
            DisplayBackgroundEdge = true;
        }

        /// <summary>The report document shown; it is rendered when set.</summary>
        public object ReportSource
        {
            get { return m_ReportSource; }
            set
            {
                m_ReportSource = value;
                ShowReport();
            }
        }

        public int ActiveViewIndex { get; set; }
        public PrintMode PrintMode { get; set; }
        public bool ReuseParameterValuesOnRefresh { get; set; }
        public bool ShowCopyButton { get; set; }
        public bool ShowParameterPanelButton { get; set; }
        public bool DisplayStatusBar { get; set; }
        public bool DisplayBackgroundEdge { get; set; }
        public ToolPanelViewType ToolPanelView { get; set; }

        public bool ShowPrintButton
        {
            get { return m_PrintButton.Visible; }
            set { m_PrintButton.Visible = value; }
        }

        public bool DisplayToolbar
        {
            get { return m_ToolStrip.Visible; }
            set { m_ToolStrip.Visible = value; }
        }

        /// <summary>Zoom in percent.</summary>
        public void Zoom(int ZoomLevel)
        {
            m_PageView.Page.Zoom = ZoomLevel / 100f;
            m_PageView.Page.Invalidate();
        }

        public void RefreshReport()
        {
            ShowReport();
            if (ReportRefresh != null) ReportRefresh(this, new ViewerEventArgs());
        }

        /// <summary>There is no print engine here: nothing is printed.</summary>
        public void PrintReport()
        {
        }

        /// <summary>Asks for a file and writes the report's listing to it.</summary>
        public void ExportReport()
        {
            ReportDocument document = m_ReportSource as ReportDocument;
            if (document == null) return;
            using (SaveFileDialog dialog = new SaveFileDialog { Filter = "Text (*.txt)|*.txt" })
                if (dialog.ShowDialog(this) == DialogResult.OK) File.WriteAllText(dialog.FileName, document.Listing(ExportFormatType.Text.ToString()));
        }

        private void ShowReport()
        {
            ReportDocument document = m_ReportSource as ReportDocument;
            m_PageView.Document = document;
            m_PageView.Page.PageObject = document == null ? null : document.Listing("Preview");
            m_PageView.Page.Invalidate();
        }
    }
}

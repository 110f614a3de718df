// Stand-in for the XtremeReportControl interop assembly and its AxXtremeReportControl wrapper, on a
// Windows Forms DataGridView: it lists the records under their columns, sorted by the sort order, and
// raises the row, edit and selection events that the program handles.
namespace XtremeReportControl
{
    using System;
    using System.Collections;
    using System.Collections.Generic;

    public class ReportColumn
    {
        internal readonly string Caption;
        internal readonly int Width;

        internal ReportColumn(int Index, string Caption, int Width, bool Resizable)
        {
            this.Index = Index;
            this.Caption = Caption;
            this.Width = Width;
            this.Resizable = Resizable;
            Editable = true;
            Visible = true;
            SortAscending = true;
        }

        /// <summary>The index of the record item the column shows.</summary>
        public int Index { get; private set; }
        public bool Editable { get; set; }
        public bool Visible { get; set; }
        public int MinimumWidth { get; set; }
        public int MaximumWidth { get; set; }
        public bool Resizable { get; set; }
        public bool AutoSize { get; set; }
        public bool SortAscending { get; set; }
    }

    public class ReportColumns : IEnumerable
    {
        private readonly List<ReportColumn> m_List = new List<ReportColumn>();

        public ReportColumn Add(int Index, string Caption, int Width, bool Resizable)
        {
            ReportColumn column = new ReportColumn(Index, Caption, Width, Resizable);
            m_List.Add(column);
            return column;
        }

        /// <summary>The column that shows record item Index.</summary>
        public ReportColumn Column(int Index)
        {
            return m_List.Find(c => c.Index == Index);
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    /// <summary>The columns the records are sorted by, first to last.</summary>
    public class ReportColumnOrder : IEnumerable
    {
        private readonly List<ReportColumn> m_List = new List<ReportColumn>();

        public void DeleteAll()
        {
            m_List.Clear();
        }

        public void Add(ReportColumn Column)
        {
            m_List.Add(Column);
        }

        /// <summary>0-based position in the sort order.</summary>
        public ReportColumn Column(int Index)
        {
            return m_List[Index];
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class ReportRecordItem
    {
        internal object Value;

        internal ReportRecordItem(object Value)
        {
            this.Value = Value;
        }
    }

    public class ReportRecord
    {
        internal readonly List<ReportRecordItem> Items = new List<ReportRecordItem>();
        private readonly ReportRecords m_Records;

        internal ReportRecord(ReportRecords Records)
        {
            m_Records = Records;
        }

        public object Tag { get; set; }

        /// <summary>0-based position in the records.</summary>
        public int Index
        {
            get { return m_Records.IndexOf(this); }
        }

        /// <summary>Appends an item; the n-th item is shown by the column with Index n.</summary>
        public ReportRecordItem AddItem(object Value)
        {
            ReportRecordItem item = new ReportRecordItem(Value);
            Items.Add(item);
            return item;
        }

        internal ReportRecordItem Item(int Index)
        {
            return Index < Items.Count ? Items[Index] : null;
        }
    }

    public class ReportRecords : IEnumerable
    {
        private readonly List<ReportRecord> m_List = new List<ReportRecord>();

        public int Count
        {
            get { return m_List.Count; }
        }

        public ReportRecord Add()
        {
            ReportRecord record = new ReportRecord(this);
            m_List.Add(record);
            return record;
        }

        public void DeleteAll()
        {
            m_List.Clear();
        }

        public void RemoveAt(int Index)
        {
            m_List.RemoveAt(Index);
        }

        internal int IndexOf(ReportRecord Record)
        {
            return m_List.IndexOf(Record);
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    public class ReportRow
    {
        internal ReportRow(ReportRecord Record)
        {
            this.Record = Record;
        }

        public ReportRecord Record { get; private set; }
    }
}

namespace AxXtremeReportControl
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.Windows.Forms;
    using XtremeReportControl;

    public delegate void _DReportControlEvents_RowDblClickEventHandler(object sender, _DReportControlEvents_RowDblClickEvent e);
    public delegate void _DReportControlEvents_ValueChangingEventHandler(object sender, _DReportControlEvents_ValueChangingEvent e);

    public class _DReportControlEvents_RowDblClickEvent
    {
        public ReportRow row;

        public _DReportControlEvents_RowDblClickEvent(ReportRow row)
        {
            this.row = row;
        }
    }

    /// <summary>Raised before an edited value is taken; cancel keeps the old value.</summary>
    public class _DReportControlEvents_ValueChangingEvent
    {
        public ReportColumn column;
        public object newValue;
        public bool cancel;

        public _DReportControlEvents_ValueChangingEvent(ReportColumn column, object newValue, bool cancel)
        {
            this.column = column;
            this.newValue = newValue;
            this.cancel = cancel;
        }
    }

    /// <summary>
    /// This stub derives from Control rather than from AxHost, the base class of generated ActiveX
    /// wrappers, so no ActiveX control is created and a DataGridView filling the control shows the
    /// columns and records instead.
    /// </summary>
    public class AxReportControl : Control, ISupportInitialize
    {
        private readonly DataGridView m_Grid = new DataGridView();
        private readonly ReportColumns m_Columns = new ReportColumns();
        private readonly ReportRecords m_Records = new ReportRecords();
        private readonly ReportColumnOrder m_SortOrder = new ReportColumnOrder();
        private bool m_AllowEdit;

        public event _DReportControlEvents_RowDblClickEventHandler RowDblClick;
        public event _DReportControlEvents_ValueChangingEventHandler ValueChanging;
        public event EventHandler SelectionChanged;

        public AxReportControl()
        {
            m_Grid.Dock = DockStyle.Fill;
            m_Grid.AllowUserToAddRows = false;
            m_Grid.AllowUserToDeleteRows = false;
            m_Grid.RowHeadersVisible = false;
            m_Grid.MultiSelect = false;
            m_Grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            m_Grid.CellDoubleClick += Grid_CellDoubleClick;
            m_Grid.CellEndEdit += Grid_CellEndEdit;
            m_Grid.SelectionChanged += (s, e) => { if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty); };
            m_Grid.ColumnWidthChanged += Grid_ColumnWidthChanged;
            Controls.Add(m_Grid);
        }

        /// <summary>
        /// The state is only kept here and never read, unlike AxHost, which applies OcxState to the
        /// ActiveX control when it creates it.
        /// </summary>
        public AxHost.State OcxState { get; set; }

        public ReportColumns Columns
        {
            get { return m_Columns; }
        }

        public ReportRecords Records
        {
            get { return m_Records; }
        }

        public ReportColumnOrder SortOrder
        {
            get { return m_SortOrder; }
        }

        /// <summary>Whether cells of editable columns can be edited.</summary>
        public bool AllowEdit
        {
            get { return m_AllowEdit; }
            set
            {
                m_AllowEdit = value;
                foreach (DataGridViewColumn gridColumn in m_Grid.Columns)
                    gridColumn.ReadOnly = !(value && ((ReportColumn)gridColumn.Tag).Editable);
            }
        }

        /// <summary>The row of the current cell, or Nothing.</summary>
        public ReportRow FocusedRow
        {
            get
            {
                DataGridViewRow row = m_Grid.CurrentRow;
                return row == null ? null : new ReportRow((ReportRecord)row.Tag);
            }
        }

        /// <summary>Shows the columns and the records, sorted by the sort order.</summary>
        public void Populate()
        {
            m_Grid.Rows.Clear();
            m_Grid.Columns.Clear();
            foreach (ReportColumn column in m_Columns)
            {
                m_Grid.Columns.Add(new DataGridViewTextBoxColumn
                {
                    HeaderText = column.Caption,
                    Width = column.Width,
                    MinimumWidth = Math.Max(2, column.MinimumWidth),
                    Visible = column.Visible,
                    Resizable = column.Resizable ? DataGridViewTriState.True : DataGridViewTriState.False,
                    AutoSizeMode = column.AutoSize ? DataGridViewAutoSizeColumnMode.Fill : DataGridViewAutoSizeColumnMode.NotSet,
                    SortMode = DataGridViewColumnSortMode.NotSortable,
                    ReadOnly = !(m_AllowEdit && column.Editable),
                    Tag = column
                });
            }
            // Each sort is stable, so sorting from the last key to the first keeps the order of the earlier keys.
            IEnumerable<ReportRecord> records = SortBy(m_Records.Cast<ReportRecord>(), m_SortOrder.Cast<ReportColumn>().Reverse());
            foreach (ReportRecord record in records)
            {
                DataGridViewRow row = new DataGridViewRow { Tag = record };
                row.CreateCells(m_Grid, m_Columns.Cast<ReportColumn>().Select(c => ItemValue(record, c)).ToArray());
                m_Grid.Rows.Add(row);
            }
        }

        private static IEnumerable<ReportRecord> SortBy(IEnumerable<ReportRecord> Records, IEnumerable<ReportColumn> LastKeyFirst)
        {
            List<ReportRecord> list = Records.ToList();
            foreach (ReportColumn key in LastKeyFirst)
            {
                ReportColumn column = key;
                list = (column.SortAscending ? list.OrderBy(r => ItemValue(r, column), Comparer<object>.Default)
                                             : list.OrderByDescending(r => ItemValue(r, column), Comparer<object>.Default)).ToList();
            }
            return list;
        }

        private static object ItemValue(ReportRecord Record, ReportColumn Column)
        {
            ReportRecordItem item = Record.Item(Column.Index);
            return item == null ? null : item.Value;
        }

        private void Grid_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || RowDblClick == null) return;
            RowDblClick(this, new _DReportControlEvents_RowDblClickEvent(new ReportRow((ReportRecord)m_Grid.Rows[e.RowIndex].Tag)));
        }

        /// <summary>An edited value is offered through ValueChanging; if cancelled, the cell shows the old value again.</summary>
        private void Grid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            DataGridViewCell cell = m_Grid.Rows[e.RowIndex].Cells[e.ColumnIndex];
            ReportColumn column = (ReportColumn)m_Grid.Columns[e.ColumnIndex].Tag;
            ReportRecordItem item = ((ReportRecord)m_Grid.Rows[e.RowIndex].Tag).Item(column.Index);
            if (item == null || Equals(cell.Value, item.Value)) return;
            _DReportControlEvents_ValueChangingEvent args = new _DReportControlEvents_ValueChangingEvent(column, cell.Value, false);
            if (ValueChanging != null) ValueChanging(this, args);
            if (args.cancel) cell.Value = item.Value; else item.Value = args.newValue;
        }

        private void Grid_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            ReportColumn column = e.Column.Tag as ReportColumn;
            if (column != null && column.MaximumWidth > 0 && e.Column.Width > column.MaximumWidth) e.Column.Width = column.MaximumWidth;
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

// The report control's interop namespace under its assembly's name, which Intacct.vb imports and uses
// nothing from; the type below only makes the namespace exist.
namespace Interop.XtremeReportControl
{
    internal static class ImportedNamespace
    {
    }
}

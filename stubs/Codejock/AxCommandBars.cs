// Stand-in for the AxXtremeCommandBars wrappers (command bars control and image manager) on Windows
// Forms: the bars dock at the top of the parent, and a click or a bound key raises Execute.
namespace AxXtremeCommandBars
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;
    using XtremeCommandBars;

    public delegate void _DCommandBarsEvents_ExecuteEventHandler(object sender, _DCommandBarsEvents_ExecuteEvent e);

    public class _DCommandBarsEvents_ExecuteEvent
    {
        public CommandBarControl control;

        public _DCommandBarsEvents_ExecuteEvent(CommandBarControl control)
        {
            this.control = control;
        }
    }

    /// <summary>Holds its bars as tool strips; bar 1, the menu bar, is always there.</summary>
    public class AxCommandBars : Control, ISupportInitialize, IMessageFilter
    {
        private const int WM_KEYDOWN = 0x100;
        private const int WM_SYSKEYDOWN = 0x104;

        private readonly List<CommandBar> m_Bars = new List<CommandBar>();
        private readonly KeyBindings m_KeyBindings = new KeyBindings();
        private readonly CommandBarsOptions m_Options;
        private ImageManagerIcons m_Icons;

        public event _DCommandBarsEvents_ExecuteEventHandler Execute;

        public AxCommandBars()
        {
            m_Options = new CommandBarsOptions(this);
            Dock = DockStyle.Top;
            ToolStrip strip = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.Professional };
            strip.SizeChanged += (s, e) => FitHeight();
            m_Bars.Add(new CommandBar(this, strip));
            Controls.Add(strip);
        }

        /// <summary>
        /// The state is only kept here and never read, unlike AxHost, whose OcxState carries the
        /// persisted settings that are applied to the ActiveX control when it is created.
        /// </summary>
        public AxHost.State OcxState { get; set; }

        /// <summary>The icon set the buttons take their pictures from, by control ID.</summary>
        public ImageManagerIcons Icons
        {
            get { return m_Icons; }
            set
            {
                m_Icons = value;
                ApplyOptions();
            }
        }

        /// <summary>
        /// In this stub the theme is only stored and changes nothing on screen, unlike the Codejock
        /// control, which redraws its bars in the chosen theme.
        /// </summary>
        public XTPVisualTheme VisualTheme { get; set; }

        public CommandBarsOptions Options
        {
            get { return m_Options; }
        }

        public KeyBindings KeyBindings
        {
            get { return m_KeyBindings; }
        }

        public int Count
        {
            get { return m_Bars.Count; }
        }

        /// <summary>1-based.</summary>
        public CommandBar this[int Index]
        {
            get { return m_Bars[Index - 1]; }
        }

        /// <summary>Bars are not customized by the user here.</summary>
        public void EnableCustomization(bool EnableCustomization)
        {
        }

        public CommandBarControl FindControl(object Type = null, object Id = null, object Option = null, object Visible = null)
        {
            foreach (CommandBar bar in m_Bars)
            {
                CommandBarControl control = bar.FindControl(Type, Id);
                if (control != null) return control;
            }
            return null;
        }

        internal void RaiseExecute(CommandBarControl Control)
        {
            if (Execute != null) Execute(this, new _DCommandBarsEvents_ExecuteEvent(Control));
        }

        internal void ApplyOptions()
        {
            foreach (CommandBar bar in m_Bars)
            {
                bar.Strip.ImageScalingSize = m_Options.ImageSize;
                bar.Rebuild();
            }
            FitHeight();
        }

        private void FitHeight()
        {
            int height = 0;
            foreach (CommandBar bar in m_Bars) height += bar.Strip.Height;
            Height = height;
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            Application.AddMessageFilter(this);
        }

        protected override void OnHandleDestroyed(EventArgs e)
        {
            Application.RemoveMessageFilter(this);
            base.OnHandleDestroyed(e);
        }

        /// <summary>A bound key pressed while the parent window holds the focus executes its control.</summary>
        public bool PreFilterMessage(ref Message m)
        {
            if ((m.Msg != WM_KEYDOWN && m.Msg != WM_SYSKEYDOWN) || Parent == null || !Parent.ContainsFocus) return false;
            Keys modifiers = Control.ModifierKeys;
            int fVirt = ((modifiers & Keys.Shift) != 0 ? 4 : 0) | ((modifiers & Keys.Control) != 0 ? 8 : 0) | ((modifiers & Keys.Alt) != 0 ? 16 : 0);
            int id;
            if (!m_KeyBindings.TryFind(fVirt, (int)m.WParam.ToInt64() & 0xFFFF, out id)) return false;
            CommandBarControl control = FindControl(null, id);
            if (control == null || !control.Enabled) return false;
            RaiseExecute(control);
            return true;
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
            FitHeight();
        }
    }

    /// <summary>The image manager control; invisible at run time.</summary>
    public class AxImageManager : Control, ISupportInitialize
    {
        public AxImageManager()
        {
            Visible = false;
        }

        /// <summary>
        /// As in AxCommandBars, the state is only kept here and never read, whereas AxHost applies
        /// OcxState to the ActiveX control it creates.
        /// </summary>
        public AxHost.State OcxState { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

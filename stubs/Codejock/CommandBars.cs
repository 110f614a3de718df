// Stand-in for the XtremeCommandBars interop assembly (command bars and the image manager's icon set):
// only the types and members that the program's files use, on Windows Forms tool strips.
namespace XtremeCommandBars
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;
    using AxXtremeCommandBars;

    public enum XTPImageState { xtpImageNormal }
    public enum XTPControlType { xtpControlButton, xtpControlButtonPopup, xtpControlSplitButtonPopup, xtpControlCustom }
    public enum XTPButtonStyle { xtpButtonAutomatic, xtpButtonCaption, xtpButtonIcon, xtpButtonIconAndCaption }
    public enum XTPVisualTheme { xtpThemeOffice2003 }
    public enum XTPToolBarFlags { xtpFlagStretched }
    public enum XTPKeyboardCuesShow { xtpKeyboardCuesShowWindowsDefault }
    public enum XTPKeyboardCuesUse { xtpKeyboardCuesUseWindowsDefault }

    /// <summary>An icon set: pictures by command ID, each ID in one or more widths.</summary>
    public class ImageManagerIcons : XtremeMarkup.ImageManagerIcons
    {
        private readonly Dictionary<int, List<Bitmap>> m_Icons = new Dictionary<int, List<Bitmap>>();

        /// <summary>The number of command IDs that have a picture.</summary>
        public int Count
        {
            get { return m_Icons.Count; }
        }

        /// <summary>The picture of the ID in the width nearest to Width, or Nothing when the set has none.</summary>
        public ImageManagerIcon GetImage(int Command, int Width)
        {
            List<Bitmap> sizes;
            if (!m_Icons.TryGetValue(Command, out sizes)) return null;
            Bitmap best = sizes.OrderBy(b => Math.Abs(b.Width - Width)).First();
            return new ImageManagerIcon(best.Width == Width ? best : new Bitmap(best, Width, Width));
        }

        /// <summary>Adds the icon behind a Windows icon handle under the command ID.</summary>
        public void AddIcon(int Handle, int Command)
        {
            using (Icon icon = Icon.FromHandle(new IntPtr(Handle)))
                Add(Command, icon.ToBitmap());
        }

        /// <summary>Loads the set from the Icon elements of a property exchange read from XML: Id attribute, base64 image.</summary>
        public void DoPropExchange(XtremeSuiteControls.PropExchange PX)
        {
            foreach (System.Xml.Linq.XElement element in PX.Elements("Icon"))
            {
                using (var stream = new System.IO.MemoryStream(Convert.FromBase64String(element.Value.Trim())))
                    Add((int)element.Attribute("Id"), new Bitmap(Image.FromStream(stream)));
            }
        }

        private void Add(int Command, Bitmap Image)
        {
            List<Bitmap> sizes;
            if (!m_Icons.TryGetValue(Command, out sizes)) m_Icons.Add(Command, sizes = new List<Bitmap>());
            sizes.RemoveAll(b => b.Width == Image.Width);
            sizes.Add(Image);
        }

        /// <summary>The picture a command bar button shows; Nothing when the set has no art for the ID.</summary>
        internal Image ImageFor(int Command, int Width)
        {
            ImageManagerIcon icon = GetImage(Command, Width);
            return icon == null ? null : icon.Image;
        }

        /// <summary>A blank placeholder where the art is missing.</summary>
        internal static Image Blank(int Width)
        {
            return new Bitmap(Width, Width);
        }
    }

    public class ImageManagerIcon
    {
        internal readonly Bitmap Image;

        internal ImageManagerIcon(Bitmap Image)
        {
            this.Image = Image;
        }

        /// <summary>The picture as an OLE picture object whose Handle is an icon handle.</summary>
        public object CreatePicture(XTPImageState State)
        {
            return new IconPicture(Image);
        }
    }

    /// <summary>An OLE picture over an icon made from a bitmap.</summary>
    internal sealed class IconPicture : stdole.StdPicture
    {
        private readonly Icon m_Icon;

        internal IconPicture(Bitmap Image)
        {
            m_Icon = Icon.FromHandle(Image.GetHicon());
        }

        // An icon handle that does not fit in 32 bits throws OverflowException here.
        public int Handle { get { return m_Icon.Handle.ToInt32(); } }
        public int hPal { get; set; }
        public short Type { get { return 3; } } // an icon
        public int Width { get { return m_Icon.Width * 2540 / 96; } } // HIMETRIC
        public int Height { get { return m_Icon.Height * 2540 / 96; } }

        public void Render(int hdc, int x, int y, int cx, int cy, int xSrc, int ySrc, int cxSrc, int cySrc, IntPtr prcWBounds)
        {
            using (Graphics g = Graphics.FromHdc(new IntPtr(hdc)))
                g.DrawIcon(m_Icon, new Rectangle(x, y, cx, cy));
        }
    }

    public class KeyBindings
    {
        private readonly Dictionary<long, int> m_Bindings = new Dictionary<long, int>();

        /// <summary>Binds a key (fVirt: 4 Shift, 8 Ctrl, 16 Alt) to a command ID.</summary>
        public void Add(int fVirt, int Key, int Cmd)
        {
            m_Bindings[((long)fVirt << 32) | (uint)Key] = Cmd;
        }

        internal bool TryFind(int fVirt, int Key, out int Cmd)
        {
            return m_Bindings.TryGetValue(((long)fVirt << 32) | (uint)Key, out Cmd);
        }
    }

    public interface ICommandBar
    {
        CommandBarControls Controls { get; }
    }

    /// <summary>A tool bar, or the drop-down of a popup control, shown as a tool strip.</summary>
    public class CommandBar : ICommandBar
    {
        internal readonly ToolStrip Strip;
        internal readonly AxCommandBars Owner;
        private readonly CommandBarControls m_Controls;

        internal CommandBar(AxCommandBars Owner, ToolStrip Strip)
        {
            this.Owner = Owner;
            this.Strip = Strip;
            m_Controls = new CommandBarControls(this);
        }

        internal bool IsPopup
        {
            get { return Strip is ToolStripDropDown; }
        }

        public CommandBarControls Controls
        {
            get { return m_Controls; }
        }

        public bool ShowGripper
        {
            get { return Strip.GripStyle == ToolStripGripStyle.Visible; }
            set { Strip.GripStyle = value ? ToolStripGripStyle.Visible : ToolStripGripStyle.Hidden; }
        }

        /// <summary>The bar stays docked at the top and stretched across it.</summary>
        public void EnableDocking(XTPToolBarFlags Flags)
        {
            Strip.Stretch = Flags == XTPToolBarFlags.xtpFlagStretched;
        }

        /// <summary>The first control with the ID (and type, when given), looking into drop-downs too.</summary>
        public CommandBarControl FindControl(object Type = null, object Id = null)
        {
            foreach (CommandBarControl control in m_Controls)
            {
                if ((Type == null || Convert.ToInt32(Type) == (int)control.ControlType) && (Id == null || Convert.ToInt32(Id) == control.Id))
                    return control;
                CommandBarControl found = control.CommandBar == null ? null : control.CommandBar.FindControl(Type, Id);
                if (found != null) return found;
            }
            return null;
        }

        /// <summary>Lays the controls out on the strip, with a separator before each group.</summary>
        internal void Rebuild()
        {
            Strip.SuspendLayout();
            Strip.Items.Clear();
            foreach (CommandBarControl control in m_Controls)
            {
                if (control.BeginGroup && Strip.Items.Count > 0) Strip.Items.Add(new ToolStripSeparator());
                control.UpdateDisplay();
                Strip.Items.Add(control.Item);
            }
            Strip.ResumeLayout();
        }
    }

    public class CommandBarControls : IEnumerable
    {
        private readonly CommandBar m_Bar;
        private readonly List<CommandBarControl> m_List = new List<CommandBarControl>();

        internal CommandBarControls(CommandBar Bar)
        {
            m_Bar = Bar;
        }

        public int Count
        {
            get { return m_List.Count; }
        }

        /// <summary>1-based.</summary>
        public CommandBarControl this[int Index]
        {
            get { return m_List[Index - 1]; }
        }

        /// <summary>Adds a control at the end, or before the 1-based position Before.</summary>
        public CommandBarControl Add(XTPControlType Type, int Id, string Caption, object Before = null)
        {
            CommandBarControl control = Type == XTPControlType.xtpControlCustom
                ? new CommandBarControlCustom(m_Bar, Id, Caption)
                : new CommandBarControl(m_Bar, Type, Id, Caption);
            int index = Before is int && (int)Before >= 1 && (int)Before <= m_List.Count ? (int)Before - 1 : m_List.Count;
            m_List.Insert(index, control);
            m_Bar.Rebuild();
            return control;
        }

        public void DeleteAll()
        {
            m_List.Clear();
            m_Bar.Rebuild();
        }

        internal int IndexOf(CommandBarControl Control)
        {
            return m_List.IndexOf(Control);
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.GetEnumerator();
        }
    }

    /// <summary>A button, popup or split button on a command bar; a click raises the owner's Execute event.</summary>
    public class CommandBarControl
    {
        internal readonly ToolStripItem Item;
        internal readonly XTPControlType ControlType;
        private readonly CommandBar m_Parent;
        private readonly CommandBar m_Popup;
        private readonly int m_Id;
        private readonly string m_Caption;
        private bool m_BeginGroup;
        private bool m_Enabled = true;
        private bool m_DefaultItem;
        private XTPButtonStyle m_Style;
        private string m_ShortcutText = "";

        internal CommandBarControl(CommandBar Parent, XTPControlType Type, int Id, string Caption)
        {
            m_Parent = Parent;
            ControlType = Type;
            m_Id = Id;
            m_Caption = Caption;
            switch (Type)
            {
                case XTPControlType.xtpControlButtonPopup:
                    Item = Parent.IsPopup ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
                    break;
                case XTPControlType.xtpControlSplitButtonPopup:
                    Item = new ToolStripSplitButton();
                    ((ToolStripSplitButton)Item).ButtonClick += (s, e) => Parent.Owner.RaiseExecute(this);
                    break;
                case XTPControlType.xtpControlCustom:
                    Item = new ToolStripControlHost(new Panel { Size = new Size(1, 1) });
                    break;
                default:
                    Item = Parent.IsPopup ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
                    Item.Click += (s, e) => Parent.Owner.RaiseExecute(this);
                    break;
            }
            if (Item is ToolStripDropDownItem)
            {
                m_Popup = new CommandBar(Parent.Owner, new ToolStripDropDownMenu());
                ((ToolStripDropDownItem)Item).DropDown = (ToolStripDropDown)m_Popup.Strip;
            }
            Item.Text = Caption;
        }

        public int Id
        {
            get { return m_Id; }
        }

        /// <summary>1-based position on its bar.</summary>
        public int Index
        {
            get { return m_Parent.Controls.IndexOf(this) + 1; }
        }

        /// <summary>The drop-down bar of a popup control; Nothing for a plain button.</summary>
        public CommandBar CommandBar
        {
            get { return m_Popup; }
        }

        public bool BeginGroup
        {
            get { return m_BeginGroup; }
            set
            {
                if (m_BeginGroup == value) return;
                m_BeginGroup = value;
                m_Parent.Rebuild();
            }
        }

        public string DescriptionText { get; set; }

        public XTPButtonStyle Style
        {
            get { return m_Style; }
            set
            {
                m_Style = value;
                UpdateDisplay();
            }
        }

        public string TooltipText
        {
            get { return Item.ToolTipText ?? ""; }
            set { Item.ToolTipText = value; }
        }

        public string ShortcutText
        {
            get { return m_ShortcutText; }
            set
            {
                m_ShortcutText = value ?? "";
                if (Item is ToolStripMenuItem) ((ToolStripMenuItem)Item).ShortcutKeyDisplayString = m_ShortcutText;
            }
        }

        public bool Enabled
        {
            get { return m_Enabled; }
            set
            {
                m_Enabled = value;
                Item.Enabled = value;
            }
        }

        /// <summary>The entry a split button's main part stands for; shown in bold.</summary>
        public bool DefaultItem
        {
            get { return m_DefaultItem; }
            set
            {
                m_DefaultItem = value;
                Item.Font = new Font(Item.Font, value ? FontStyle.Bold : FontStyle.Regular);
            }
        }

        /// <summary>Shows the picture from the owner's icon set and/or the caption, as the style asks.</summary>
        internal void UpdateDisplay()
        {
            if (Item is ToolStripControlHost) return;
            AxCommandBars owner = m_Parent.Owner;
            int size = owner.Options.IconSize;
            Image image = owner.Icons == null ? null : owner.Icons.ImageFor(m_Id, size);
            Item.Image = image ?? ImageManagerIcons.Blank(size);
            Item.TextImageRelation = owner.Options.ShowTextBelowIcons && !m_Parent.IsPopup ? TextImageRelation.ImageAboveText : TextImageRelation.ImageBeforeText;
            if (m_Parent.IsPopup || m_Style == XTPButtonStyle.xtpButtonIconAndCaption)
                Item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            else if (m_Style == XTPButtonStyle.xtpButtonCaption)
                Item.DisplayStyle = ToolStripItemDisplayStyle.Text;
            else
                // An icon-only button whose art is missing shows its caption instead.
                Item.DisplayStyle = image == null ? ToolStripItemDisplayStyle.Text : ToolStripItemDisplayStyle.Image;
        }
    }

    /// <summary>A control that hosts another window, given by its handle.</summary>
    public class CommandBarControlCustom : CommandBarControl
    {
        private int m_Handle;

        internal CommandBarControlCustom(CommandBar Parent, int Id, string Caption)
            : base(Parent, XTPControlType.xtpControlCustom, Id, Caption)
        {
        }

        /// <summary>The hosted window's handle; 0 releases the hosted control.</summary>
        public int Handle
        {
            get { return m_Handle; }
            set
            {
                m_Handle = value;
                Control panel = ((ToolStripControlHost)Item).Control;
                panel.Controls.Clear();
                Control hosted = value == 0 ? null : Control.FromHandle(new IntPtr(value));
                if (hosted == null) return;
                panel.Size = hosted.Size;
                hosted.Location = Point.Empty;
                panel.Controls.Add(hosted);
            }
        }
    }

    public class CommandBarsOptions
    {
        private readonly AxCommandBars m_Owner;
        private Size m_SmallSize = new Size(16, 16);
        private Size m_LargeSize = new Size(32, 32);
        private bool m_LargeIcons;
        private bool m_ShowTextBelowIcons;

        internal CommandBarsOptions(AxCommandBars Owner)
        {
            m_Owner = Owner;
        }

        internal int IconSize
        {
            get { return (m_LargeIcons ? m_LargeSize : m_SmallSize).Width; }
        }

        public void SetIconSize(bool LargeIcons, int cx, int cy)
        {
            if (LargeIcons) m_LargeSize = new Size(cx, cy); else m_SmallSize = new Size(cx, cy);
            m_Owner.ApplyOptions();
        }

        public bool LargeIcons
        {
            get { return m_LargeIcons; }
            set
            {
                m_LargeIcons = value;
                m_Owner.ApplyOptions();
            }
        }

        public bool ShowTextBelowIcons
        {
            get { return m_ShowTextBelowIcons; }
            set
            {
                m_ShowTextBelowIcons = value;
                m_Owner.ApplyOptions();
            }
        }

        public bool ShowExpandButtonAlways { get; set; }
        public XTPKeyboardCuesShow KeyboardCuesShow { get; set; }
        public XTPKeyboardCuesUse KeyboardCuesUse { get; set; }

        internal Size ImageSize
        {
            get { return m_LargeIcons ? m_LargeSize : m_SmallSize; }
        }
    }
}

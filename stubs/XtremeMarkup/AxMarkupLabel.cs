// Stand-in for the AxXtremeMarkup wrapper (the markup label control) on Windows Forms: it shows the
// caption's text, and its Hyperlink elements as links that call the handler set on MarkupContext.
namespace AxXtremeMarkup
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Text;
    using System.Windows.Forms;
    using System.Xml.Linq;
    using XtremeMarkup;

    public class AxMarkupLabel : Control, ISupportInitialize
    {
        private readonly LinkLabel m_Label = new LinkLabel();
        private readonly MarkupContext m_Context = new MarkupContext();
        private readonly List<LinkLabel.Link> m_Links = new List<LinkLabel.Link>();
        private string m_Caption = "";

        public AxMarkupLabel()
        {
            m_Label.Dock = DockStyle.Fill;
            m_Label.LinkClicked += Label_LinkClicked;
            Controls.Add(m_Label);
        }

        /// <summary>
        /// In this stub, setting OcxState only stores the value, unlike AxHost, whose setter loads
        /// the persisted state into the ActiveX control.
        /// </summary>
        public AxHost.State OcxState { get; set; }

        public ImageManagerIcons Icons { get; set; }

        public MarkupContext MarkupContext
        {
            get { return m_Context; }
        }

        /// <summary>The markup; its text is shown with line breaks, Hyperlink elements become links.</summary>
        public string Caption
        {
            get { return m_Caption; }
            set
            {
                m_Caption = value ?? "";
                m_Links.Clear();
                StringBuilder text = new StringBuilder();
                try
                {
                    AppendText(XElement.Parse(m_Caption), text);
                }
                catch (System.Xml.XmlException)
                {
                    // Markup that is not well-formed is shown as it is.
                    m_Links.Clear();
                    text.Clear().Append(m_Caption);
                }
                m_Label.Links.Clear();
                m_Label.Text = text.ToString().TrimEnd('\n');
                foreach (LinkLabel.Link link in m_Links) m_Label.Links.Add(link);
            }
        }

        private void AppendText(XElement element, StringBuilder text)
        {
            int start = text.Length;
            foreach (XNode node in element.Nodes())
            {
                if (node is XText) text.Append(((XText)node).Value);
                else if (node is XElement) AppendText((XElement)node, text);
            }
            switch (element.Name.LocalName)
            {
                case "LineBreak":
                    text.Append('\n');
                    break;
                case "TextBlock":
                    if (text.Length > 0 && text[text.Length - 1] != '\n') text.Append('\n');
                    break;
                case "Hyperlink":
                    MarkupHyperlink link = new MarkupHyperlink { Tag = (string)element.Attribute("Tag") };
                    m_Links.Add(new LinkLabel.Link(start, text.Length - start, new object[] { (string)element.Attribute("Click"), link }));
                    break;
            }
        }

        private void Label_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            object[] data = (object[])e.Link.LinkData;
            m_Context.RaiseClick((string)data[0], (MarkupObject)data[1]);
        }

        /// <summary>
        /// BeginInit and EndInit are empty in this stub, unlike AxHost, which uses them to put off
        /// and then finish setting up the ActiveX control.
        /// </summary>
        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

// Stand-in for the XtremeSuiteControls and XtremeSkinFramework interop assemblies: the global settings
// with their icon set and property exchange (XML), and the skin framework type, as the program uses them.
namespace XtremeSuiteControls
{
    using System.Collections.Generic;
    using System.Xml.Linq;

    public class SuiteControlsGlobalSettingsClass
    {
        private readonly XtremeCommandBars.ImageManagerIcons m_Icons = new XtremeCommandBars.ImageManagerIcons();

        public XtremeCommandBars.ImageManagerIcons Icons
        {
            get { return m_Icons; }
        }

        public PropExchange CreatePropExchange()
        {
            return new PropExchange();
        }
    }

    /// <summary>Property data read from an XML file whose root element has the given name.</summary>
    public class PropExchange
    {
        private string m_RootName;
        private XElement m_Root;

        public void CreateAsXML(bool Loading, string RootSection)
        {
            m_RootName = RootSection;
        }

        /// <summary>False when the file is missing, is not XML, or has another root.</summary>
        public bool LoadFromFile(string FileName)
        {
            try
            {
                m_Root = XDocument.Load(FileName).Root;
            }
            catch (System.Exception)
            {
                return false;
            }
            return m_Root != null && m_Root.Name.LocalName == m_RootName;
        }

        internal IEnumerable<XElement> Elements(string Name)
        {
            return m_Root == null ? new XElement[0] : m_Root.Descendants(Name);
        }
    }
}

namespace XtremeSkinFramework
{
    /// <summary>The host's skin framework object; the program only holds on to it.</summary>
    public class SkinFramework
    {
        /// <summary>Skins one window; the stand-in has no skins, so the window keeps its own look.</summary>
        public void ApplyWindow(int hWnd) { }
    }
}

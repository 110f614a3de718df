// Stand-in for the XtremeMarkup interop assembly (markup label object model): only the types and
// members that the program's files use, on Windows Forms. Built by 003_XtremeMarkup/src/XtremeMarkup.csproj.
namespace XtremeMarkup
{
    using System;
    using System.Reflection;

    /// <summary>The label's COM event interface; the program handles no label event through it.</summary>
    public interface _DMarkupLabelEvents_Event
    {
    }

    /// <summary>An icon set a label draws its Image elements from; the command-bar icon set is one.</summary>
    public interface ImageManagerIcons
    {
    }

    /// <summary>An element of the markup; Tag holds the element's Tag attribute.</summary>
    public class MarkupObject
    {
        public object Tag { get; set; }
    }

    public class MarkupHyperlink : MarkupObject
    {
    }

    public class MarkupRoutedEventArgs : EventArgs
    {
    }

    /// <summary>Resolves the Click attributes of the markup to public methods of the handler object.</summary>
    public class MarkupContext
    {
        private object m_Handler;

        public void SetHandler(object Handler)
        {
            m_Handler = Handler;
        }

        internal void RaiseClick(string MethodName, MarkupObject Sender)
        {
            if (m_Handler == null || string.IsNullOrEmpty(MethodName)) return;
            MethodInfo method = m_Handler.GetType().GetMethod(MethodName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
            if (method != null) method.Invoke(m_Handler, new object[] { Sender, new MarkupRoutedEventArgs() });
        }
    }
}

/*
 * Handler signatures for navigation and exception events, each paired with an EventArgs subclass
 * that carries no data of its own.
 */
namespace OutlookTemplateDesigner
{
    public delegate void HtmlNavigationEventHandler(object sender, HtmlNavigationEventArgs e);

    public delegate void HtmlExceptionEventHandler(object sender, HtmlExceptionEventArgs e);
}

namespace OutlookTemplateDesigner
{
    public class HtmlNavigationEventArgs : System.EventArgs { }

    public class HtmlExceptionEventArgs : System.EventArgs { }
}

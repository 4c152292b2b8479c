using System.Windows.Forms;
using System.Security.Permissions;
using Microsoft.Win32;

namespace OutlookTemplateDesigner.Common
{
    /// <summary>
    /// A WebBrowser that handles F5 itself instead of passing it to the browser.
    /// </summary>
    public class SubWebBrowser : WebBrowser
    {
        public SubWebBrowser() : base() { }

        public override bool PreProcessMessage(ref System.Windows.Forms.Message msg)
        {
            // 0x100 is WM_KEYDOWN. Returning false keeps the key from
            // the browser's own processing.
            if (msg.Msg == 0x100 && (int)msg.WParam == (int)Keys.F5) return false;
            return base.PreProcessMessage(ref msg);
        }
    }
}

using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace OutlookTemplateDesigner
{
    /// <summary>
    /// The user32 calls of the editor. Off Windows there is no user32: the focus comes from
    /// Windows Forms, and the click is handed straight to the editor.
    /// </summary>
    static class Win32
    {
        const uint MOUSEEVENTF_LEFTDOWN = 0x02;
        const uint MOUSEEVENTF_LEFTUP = 0x04;

        [DllImport("user32.dll", EntryPoint = "GetFocus")]
        static extern IntPtr GetFocusWindow();

        [DllImport("user32.dll")]
        static extern void mouse_event(uint dwFlags, uint dx, uint dy, uint dwData, UIntPtr dwExtraInfo);

        internal static bool IsWindows => Environment.OSVersion.Platform == PlatformID.Win32NT;

        internal static IntPtr GetFocus()
        {
            if (IsWindows) return GetFocusWindow();
            var control = Form.ActiveForm?.ActiveControl;
            return control == null ? IntPtr.Zero : control.Handle;
        }

        /// <summary>
        /// A left click where the mouse pointer is: after a drop, that is in the editor.
        /// </summary>
        internal static void DoMouseClick()
        {
            if (IsWindows)
            {
                mouse_event(MOUSEEVENTF_LEFTDOWN | MOUSEEVENTF_LEFTUP, 0, 0, 0, UIntPtr.Zero);
            }
            else
            {
                HtmlEditor.Current?.DocumentClick();
            }
        }
    }
}

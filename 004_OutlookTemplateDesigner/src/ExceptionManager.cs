/*
 * Reports any exception that reaches the top of the program: it is written to the trace file in
 * trace mode, then shown in an error box.
 */
using System;
using System.Windows.Forms;

namespace OutlookTemplateDesigner.ExceptionManager
{
    /// <summary>
    /// Reports exceptions that nothing else catches: written to the trace file and shown.
    /// </summary>
    static class UnhandledExceptionManager
    {
        internal static void AddHandler()
        {
            Application.ThreadException += (sender, e) => Report(e.Exception);
            // ExceptionObject may not be an Exception, so ex can be null in Report.
            AppDomain.CurrentDomain.UnhandledException += (sender, e) => Report(e.ExceptionObject as Exception);
        }

        static void Report(Exception ex)
        {
            if (Program.IsTraceMode())
            {
                Program.WriteTraceText(Program.TraceTdaLogFile, "Unhandled exception: " + ex, true);
            }
            MessageBox.Show(ex?.ToString(), AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}

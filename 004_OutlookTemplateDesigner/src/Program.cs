/*
 * Entry point and shared static state for the designer. The bookmark sets and control lists are
 * read by NodeDropper and Output, and DroppedControl and Command carry a pending drop from
 * NodeDropper across a simulated mouse click. Tracing writes to a file in the user's
 * application-data folder and stays on while that file exists.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;

namespace OutlookTemplateDesigner
{
	class Program
	{
		internal enum CallerId
		{
            Unknown,
			MailItem
		}

        internal static HashSet<string> RootBookmarks = new HashSet<string>();
        internal static HashSet<string> TableBookmarks = new HashSet<string>();
        internal static HashSet<string> ColumnBookmarks = new HashSet<string>();
        internal static HashSet<string> ImageBookmarks = new HashSet<string>();
        internal static HashSet<string> CheckBoxBookmarks = new HashSet<string>();

		internal static List<SourceControl> Tables = new List<SourceControl>();
		internal static List<SourceControl> ColumnControls = new List<SourceControl>();

        /// <summary>
        /// Both stay null until a drop sets them; NodeDropper sets Command only when the drop
        /// should start a bullet list.
        /// </summary>
        internal static string DroppedControl = null;
        internal static string Command = null;
        internal static CallerId Caller = CallerId.Unknown;

        internal static string DataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CALVETRO Document Creation");
        internal static string TraceTdaLogFile = Path.Combine(DataFolder, "otd.txt");

        [DllImport("user32.dll")]
        private static extern bool SetProcessDPIAware();

        /// <summary>
        /// Any error while checking the file, such as a bad path, counts as tracing off.
        /// </summary>
        internal static bool IsTraceMode()
        {
            bool ret = false;

            try
            {
                // On while the trace file exists, so creating or deleting it switches tracing.
                ret = File.Exists(TraceTdaLogFile);
            } catch { }

            return ret;
        }

        /// <summary>
        /// Appends one line and creates the file if needed; addTime adds a month/day time stamp at
        /// the end. Write errors are ignored, so tracing never interrupts the caller.
        /// </summary>
        internal static void WriteTraceText(string fileName, string text, bool addTime = false)
        {
            try
            {
                if (addTime)
                {
                    text = text + " " + DateTime.Now.ToString("MM/dd HH:mm:ss");
                }

                using (StreamWriter writer = new StreamWriter(fileName, true))
                {
                    writer.WriteLine(text);
                }
            }
            catch 
            {
                //ignore errors when writing to tracefile
            }
        }

        [STAThread]
        static void Main(string[] args)
        {
            // Enable support for 4K resolution (user32 exists only on Windows)
            if (Environment.OSVersion.Version.Major >= 6 && Win32.IsWindows)
                SetProcessDPIAware();


            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            ExceptionManager.UnhandledExceptionManager.AddHandler();
            // Command-line arguments are passed to MainForm unchanged.
            Application.Run(new MainForm(args));
        }
    }

}

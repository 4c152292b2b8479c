/*
 * Runs as a setup custom action. On install it reads three folder paths from the installer context
 * and registers four add-in assemblies for COM with each regasm.exe found for the running runtime
 * version. It then creates a demo folder under the documents folder and an application folder
 * under the application-data folder, writes a license key once, and unpacks the bundled zip into
 * the demo folder. On uninstall it unregisters the same assemblies.
 */
using System;
using System.IO;
using System.Windows.Forms;
     using Microsoft.Win32;
using System.Configuration.Install;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.IO.Compression;
using System.Collections.Generic;

namespace SetupCustomAction
{
    /// <summary>
    /// RunInstaller(true) lets installer tools such as InstallUtil find and run this class.
    /// </summary>
    [RunInstaller(true)]
    public class AddInInstaller : Installer
    {
        //************************ CONSTANTS ************************
        private const string AppName = "CALVETRO Document Creation";
        /// <summary>
        /// The zip is expected in the install target folder, and its contents go into the demo
        /// folder.
        /// </summary>
        private const string ZipFileName = "4topsdocumentcreationdemo.zip";
        private const string DemoFolderName = "CALVETRO Document Creation Demo";

        //************************ VARIABLES ************************
        string _myDocumentsFolder;
        /// <summary>
        /// These are set from the installer context at the start of Install and used only there.
        /// </summary>
        string _appFolder;
        string _appDataFolder;
        private System.ComponentModel.IContainer components;

        public AddInInstaller() : base()
        {
            InitializeComponent();
        }

        #region Install/Uninstall
        [SecurityPermissionAttribute(SecurityAction.Demand)]
        public override void Install(System.Collections.IDictionary stateSaver)
        {
            // The setup must pass MyDocs, TargetDir and AppData. A missing key yields null, Trim
            // then throws, and the install stops.
            _myDocumentsFolder = Context.Parameters["MyDocs"].Trim();
            _appFolder = Context.Parameters["TargetDir"].Trim();
            _appDataFolder = Context.Parameters["AppData"].Trim();

            base.Install(stateSaver);

            // /codebase records each assembly's file path, so COM clients can load it from the
            // install folder.
            RegAsm("/codebase"); //Register Assemblies.

            string zipPath = Path.Combine(_appFolder, ZipFileName);

            string demoFolder = Path.Combine(_myDocumentsFolder, DemoFolderName);
            if (!Directory.Exists(demoFolder))
            {
                Directory.CreateDirectory(demoFolder);
            }

            string projectFolder = Path.Combine(_appDataFolder, AppName);
            if (!Directory.Exists(projectFolder))
            {
                Directory.CreateDirectory(projectFolder);
            }

            // Create a license file the first time.
            var licenseFile = Path.Combine(projectFolder, "license.txt");
            
            // The file is written only when absent, so an existing key survives reinstalls.
            if (!File.Exists(licenseFile))
            {
                CreateLicenseFile(licenseFile);
            }

            // CreateDirectory does nothing for a folder that already exists, so rerunning this is
            // harmless.
            List<string> demoSubfolders = new List<string>{ "Templates", "Other"};
            foreach (string subfolder in demoSubfolders)
            {
                Directory.CreateDirectory(Path.Combine(demoFolder, subfolder));
            }

            // Extraction overwrites existing demo files. Its failures are shown in a message box
            // and do not fail the install.
            ExtractFilesFromZip(zipPath, demoFolder);
        }

        private void CreateLicenseFile(string licenseFile)
        {
            // A GUID string has 36 characters with four dashes. Replacing the dashes with 'A'
            // keeps 36, Substring keeps the first 30, and ToUpper uppercases the hex letters.
            string licenseString = Guid.NewGuid().ToString().Replace("-", "A").Substring(0, 30).ToUpper();
            char[] array = licenseString.ToCharArray();
            // Positions 1, 9, 5 and 6 of the key are overwritten with the four characters of the
            // literal, in that order.
            array[1] = "1956"[0];
            array[9] = "1956"[1];
            array[5] = "1956"[2];
            array[6] = "1956"[3];
            licenseString = new string(array);
            // A dash goes after each full 6-character group. Thirty characters give five groups
            // and 35 characters ending in a dash, which the next line drops, leaving a
            // 34-character key shaped XXXXXX-XXXXXX-XXXXXX-XXXXXX-XXXXXX.
            licenseString = System.Text.RegularExpressions.Regex.Replace(licenseString, ".{6}", "$0-");
            licenseString = licenseString.Remove(licenseString.Length - 1);
            File.WriteAllText(licenseFile, licenseString);
        }

        [SecurityPermissionAttribute(SecurityAction.Demand)]
        public override void Uninstall(System.Collections.IDictionary savedState)
        {
            // Unregistration errors are shown but swallowed, so base.Uninstall still runs.
            try
            {
                RegAsm("/u");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
            base.Uninstall(savedState);
        }
        #endregion

        private void RegAsm(string parameters)
        {
            string runtimeDirectoryPath = RuntimeEnvironment.GetRuntimeDirectory();
            // From a runtime directory such as ...\Microsoft.NET\Framework\v4.0.30319\, going up
            // two levels reaches ...\Microsoft.NET, the parent of Framework and Framework64.
            string frameworkDirectoryPath = Path.GetFullPath(Path.Combine(runtimeDirectoryPath, @"..\.."));
            string version = RuntimeEnvironment.GetSystemVersion();

            // Both the 32-bit and the 64-bit regasm for the running version are tried, so the
            // assemblies are registered with each one that exists.
            string[] regasmPaths = new string[]
            {
                frameworkDirectoryPath + @"\Framework\" + version + @"\regasm.exe",
                frameworkDirectoryPath + @"\Framework64\" + version + @"\regasm.exe"
            };

            // This is read from the context rather than the field, because Uninstall calls this
            // method without Install having set _appFolder.
            string appFolder = Context.Parameters["TargetDir"].Trim();
            string accessDLLPath = Path.Combine(appFolder, "CALVETRODocumentCreationUsingMSAccess.dll");
            string wordDLLPath = Path.Combine(appFolder, "WordTemplateDesigner.dll");
            string excelDLLPath = Path.Combine(appFolder, "ExcelTemplateDesigner.dll");
            string powerPointDLLPath = Path.Combine(appFolder, "PowerPointTemplateDesigner.dll");

            // A regasm path that does not exist is skipped silently. Each one found runs on all
            // four assemblies in turn.
            foreach (string regasmPath in regasmPaths)
            {
                if (File.Exists(regasmPath))
                {
                    RunProcess(regasmPath, accessDLLPath, parameters);
                    RunProcess(regasmPath, wordDLLPath, parameters);
                    RunProcess(regasmPath, excelDLLPath, parameters);
                    RunProcess(regasmPath, powerPointDLLPath, parameters);
                }
            }
        }

        private void RunProcess(string path, string dllPath, string parameters)
        {
            // The DLL path is quoted so spaces survive, and the switch follows, e.g.
            // "C:\...\WordTemplateDesigner.dll" /codebase.
            using (Process process = new Process()
            {
                StartInfo =
                {
                    CreateNoWindow = true,
                    ErrorDialog = false,
                    UseShellExecute = false,
                    FileName = path,
                    Verb = "runas",
                    Arguments = $"\"{dllPath}\" {parameters}"
                }
            })
            {
                process.Start();
                // Waiting makes each registration finish before the next one starts.
                process.WaitForExit();
            }
        }

        private static bool ExtractFilesFromZip(String zipPath, string extractPath)
        {
            bool result = true;
            try
            {
                using (ZipArchive archive = ZipFile.OpenRead(zipPath))
                {

                    foreach (ZipArchiveEntry entry in archive.Entries)
                    {
                        // GetFullPath resolves any ".." segments in the entry name, so the prefix
                        // check below sees the real destination.
                        string destinationPath = Path.GetFullPath(Path.Combine(extractPath, entry.FullName));

                        // https://snyk.io/research/zip-slip-vulnerability
                        // ensures the file is extracted to the intended directory
                        if (!destinationPath.StartsWith(extractPath, StringComparison.OrdinalIgnoreCase))
                        {
                            throw new IOException("Trying to extract file outside of destination directory. See this link for more info: https://snyk.io/research/zip-slip-vulnerability");
                        }

                        // Directory entries end with a slash and so have an empty Name.
                        // GetDirectoryName then strips the trailing separator to give the folder
                        // itself.
                        if (entry.Name == "") // if a directory
                        {
                            Directory.CreateDirectory(Path.GetDirectoryName(destinationPath));
                        }
                        else
                        {
                            // Passing true overwrites a file already at the destination.
                            entry.ExtractToFile(destinationPath, true);
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                // Any failure, including the outside-destination check, lands here. Entries
                // extracted before it stay on disk.
                result = false;
                MessageBox.Show(ex.ToString());
            }
            return result;
        }

        #region Dispose
        protected override void Dispose(bool disposing)
        {
            // Only managed disposal releases the container created in InitializeComponent. The
            // base class is always disposed afterwards.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        #endregion
    }
}

/*
 * Runs the setup installer directly by giving it an InstallContext whose TargetDir, MyDocs and
 * AppData parameters point at the test assembly's folder and a per-test temporary root. Install is
 * expected to build the demo folders, unpack the demo, and write a setup key only when no license
 * file exists. Dispose deletes the whole root.
 */
using System;
using System.Collections;
using System.Configuration.Install;
using System.IO;
using SetupCustomAction;
using Xunit;

namespace SetupCustomAction.Tests
{
    public class AddInInstallerTests : IDisposable
    {
        // The test folder holds a copy of the demo zip from the application folder.
        static readonly string AppFolder = Path.GetDirectoryName(typeof(AddInInstaller).Assembly.Location);
        /// <summary>
        /// Every path the installer writes to lies beneath this root, so deleting it cleans up
        /// after each test.
        /// </summary>
        readonly string _root = Path.Combine(Path.GetTempPath(), "setup-" + Guid.NewGuid().ToString("N"));

        string MyDocs => Path.Combine(_root, "docs");
        string AppData => Path.Combine(_root, "appdata");
        string LicenseFile => Path.Combine(AppData, "CALVETRO Document Creation", "license.txt");

        AddInInstaller NewInstaller()
        {
            // The folders reach the installer only through Context.Parameters, so each test builds
            // a fresh installer with the same three values.
            var installer = new AddInInstaller { Context = new InstallContext() };
            installer.Context.Parameters["TargetDir"] = AppFolder;
            installer.Context.Parameters["MyDocs"] = MyDocs;
            installer.Context.Parameters["AppData"] = AppData;
            return installer;
        }

        public void Dispose() => Directory.Delete(_root, true);

        [Fact]
        public void InstallCreatesDemoFoldersSetupKeyAndUnpacksTheDemo()
        {
            NewInstaller().Install(new Hashtable());

            string demo = Path.Combine(MyDocs, "CALVETRO Document Creation Demo");
            Assert.True(Directory.Exists(Path.Combine(demo, "Templates")));
            Assert.True(Directory.Exists(Path.Combine(demo, "Other")));
            Assert.True(File.Exists(Path.Combine(demo, "Templates", "readme.txt")));
            // A setup key: five dashed groups of six, with 1, 9, 5, 6 at positions 1, 9, 5, 6 of the bare key.
            string key = File.ReadAllText(LicenseFile);
            // Six upper-case hex digits, then four dash-prefixed groups of six: 34 characters in
            // all.
            Assert.Matches("^[0-9A-F]{6}(-[0-9A-F]{6}){4}$", key);
            string bare = key.Replace("-", "");
            Assert.Equal("1956", new string(new[] { bare[1], bare[9], bare[5], bare[6] }));
        }

        [Fact]
        public void SecondInstallKeepsTheExistingLicenseFile()
        {
            // The existing file stands for an earlier install, and its text must come back
            // unchanged.
            Directory.CreateDirectory(Path.GetDirectoryName(LicenseFile));
            File.WriteAllText(LicenseFile, "EXISTING-KEY");

            NewInstaller().Install(new Hashtable());

            Assert.Equal("EXISTING-KEY", File.ReadAllText(LicenseFile));
        }

        [Fact]
        public void UninstallRuns()
        {
            // Dispose deletes the root, so it must exist even if Uninstall creates nothing; the
            // test passes when Uninstall throws no exception.
            Directory.CreateDirectory(_root);
            NewInstaller().Uninstall(new Hashtable());
        }
    }
}

// Example start of the installer custom action: it does the setup program's part and no more.
// Usage: SetupHost install|uninstall /TargetDir=... /MyDocs=... /AppData=...
using System;
using System.Collections;
using System.Configuration.Install;
using System.Linq;
using SetupCustomAction;

namespace SetupHost
{
    static class Program
    {
        static int Main(string[] args)
        {
            if (args.Length == 0 || (args[0] != "install" && args[0] != "uninstall"))
            {
                Console.Error.WriteLine("usage: SetupHost install|uninstall /TargetDir=... /MyDocs=... /AppData=...");
                return 2;
            }
            using (var installer = new AddInInstaller())
            {
                // Mono's InstallContext parser keeps the '/' and lower-cases the paths, so the
                // parameters are set here as the setup program passes them.
                installer.Context = new InstallContext();
                foreach (string arg in args.Skip(1))
                {
                    int eq = arg.IndexOf('=');
                    installer.Context.Parameters[arg.Substring(0, eq).TrimStart('/', '-')] = arg.Substring(eq + 1);
                }
                var state = new Hashtable();
                if (args[0] == "install")
                    installer.Install(state);
                else
                    installer.Uninstall(state);
            }
            Console.WriteLine(args[0] + " done");
            return 0;
        }
    }
}

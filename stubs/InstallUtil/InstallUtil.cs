// Stand-in for the .NET Framework's InstallUtil.exe (Mono's installutil runs Install for /u too):
// it creates each [RunInstaller(true)] installer of the assembly it is given and runs its Install
// and Commit, or with /u its Uninstall, reporting an exception of that phase as the tool does.
using System;
using System.Collections;
using System.ComponentModel;
using System.Configuration.Install;
using System.IO;
using System.Linq;
using System.Reflection;

static class InstallUtil
{
    static int Main(string[] args)
    {
        bool uninstall = args.Any(a => a.Equals("/u", StringComparison.OrdinalIgnoreCase) || a.Equals("/uninstall", StringComparison.OrdinalIgnoreCase));
        string path = args.FirstOrDefault(a => !a.StartsWith("/") || File.Exists(a));
        if (path == null)
        {
            Console.Error.WriteLine("Usage: InstallUtil [/u] assembly");
            return 1;
        }
        Assembly asm = Assembly.LoadFrom(Path.GetFullPath(path.Replace('\\', Path.DirectorySeparatorChar)));
        var installers = asm.GetTypes().Where(t => typeof(Installer).IsAssignableFrom(t) && !t.IsAbstract
            && t.GetCustomAttributes(typeof(RunInstallerAttribute), false).Cast<RunInstallerAttribute>().Any(r => r.RunInstaller));
        foreach (Type t in installers)
        {
            var installer = (Installer)Activator.CreateInstance(t);
            installer.Context = new InstallContext(null, new[] { "/assemblypath=" + asm.Location });
            var state = new Hashtable();
            try
            {
                if (uninstall)
                    installer.Uninstall(state);
                else
                {
                    installer.Install(state);
                    installer.Commit(state);
                }
                Console.WriteLine("The " + (uninstall ? "uninstall" : "install") + " of " + t.FullName + " has completed.");
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine("An exception occurred during the " + (uninstall ? "Uninstall" : "Install") + " phase.");
                Console.Error.WriteLine(ex.GetType().FullName + ": " + ex.Message);
                return 1;
            }
        }
        return 0;
    }
}

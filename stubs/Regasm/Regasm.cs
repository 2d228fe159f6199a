// Stand-in for the .NET Framework's Regasm.exe (there is no COM registry here): it loads the
// assembly it is given and lists the COM-visible classes that Regasm would register.
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

static class Regasm
{
    static int Main(string[] args)
    {
        string path = args.FirstOrDefault(a => !a.StartsWith("/") || System.IO.File.Exists(a));
        if (path == null)
        {
            Console.Error.WriteLine("RegAsm : error RA0000 : No input file has been specified");
            return 100;
        }
        try
        {
            Assembly asm = Assembly.LoadFrom(path.Replace('\\', System.IO.Path.DirectorySeparatorChar));
            var visible = asm.GetCustomAttribute<ComVisibleAttribute>();
            bool assemblyVisible = visible == null || visible.Value;
            foreach (Type t in asm.GetTypes())
            {
                var typeVisible = t.GetCustomAttribute<ComVisibleAttribute>();
                // Real Regasm with /codebase writes the assembly's path into the registry; this
                // stub only appends the path it was given to the printed line.
                if (t.IsPublic && t.IsClass && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null
                    && (typeVisible != null ? typeVisible.Value : assemblyVisible))
                    Console.WriteLine("Registering " + t.FullName + (args.Contains("/codebase", StringComparer.OrdinalIgnoreCase) ? " (codebase " + path + ")" : ""));
            }
            Console.WriteLine("Types registered successfully");
            return 0;
        }
        catch (Exception ex)
        {
            Console.Error.WriteLine("RegAsm : error RA0000 : " + ex.Message);
            return 100;
        }
    }
}

// STAND-IN FOR THE HOST (Autodesk Revit): the console program that plays the host.
//   mono RevitHost.exe <add-in dll> <model file> [<command class full name>]
// Loads the add-in, runs its IExternalApplication.OnStartup and lists the ribbon it made,
// opens the model, runs the named command as a button click does, prints Result and message,
// raises Idling while the add-in listens, saves the model, and calls OnShutdown.
// The user's answers (dialogs, picks) come from standard input, one line each (ScreenUser.cs).
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using RevitStandIn;

namespace RevitHost
{
    public static class Program
    {
        private const int MaxIdling = 10000;

        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.WriteLine("usage: mono RevitHost.exe <add-in dll> <model file> [<command class full name>]");
                return 2;
            }
            if (Environment.GetEnvironmentVariable("USERPROFILE") == null)
            {
                // the host runs on Windows, where every user has a profile folder with Documents in it
                Environment.SetEnvironmentVariable("USERPROFILE", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile));
            }
            Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("USERPROFILE"), "Documents"));
            if (Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH") == null)
            {
                // the host machine's registry (with .NET Framework 4's key), made by host-process.sh beside Revit.exe
                Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry"));
            }
            string addinPath = Path.GetFullPath(args[0]);
            string addinDir = Path.GetDirectoryName(addinPath);
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) =>
            {
                string candidate = Path.Combine(addinDir, new AssemblyName(e.Name).Name + ".dll");
                return File.Exists(candidate) ? Assembly.LoadFrom(candidate) : null;
            };
            Assembly addin = Assembly.LoadFrom(addinPath);
            Console.WriteLine("[host] loaded add-in " + addin.GetName().Name);

            UIControlledApplication host = Host.Start();
            IExternalApplication[] apps = addin.GetTypes()
                .Where(t => typeof(IExternalApplication).IsAssignableFrom(t) && !t.IsAbstract)
                .Select(t => (IExternalApplication)Activator.CreateInstance(t)).ToArray();
            foreach (IExternalApplication app in apps)
            {
                Console.WriteLine("[host] " + app.GetType().FullName + ".OnStartup: " + Guard(() => app.OnStartup(host)));
            }
            foreach (string line in Host.Ribbon(host))
            {
                Console.WriteLine("[ribbon] " + line);
            }

            UIApplication ui = Host.OpenModel(host, args[1]);
            Document doc = ui.ActiveUIDocument.Document;
            if (args.Length > 2)
            {
                string message;
                RunCommand(addin.GetType(args[2], true), ui, Console.In, Console.Out, out message);
            }
            if (doc.IsValidObject)
            {
                Host.Save(doc);
                Console.WriteLine("[host] saved " + doc.PathName);
            }
            foreach (IExternalApplication app in apps)
            {
                Console.WriteLine("[host] " + app.GetType().FullName + ".OnShutdown: " + Guard(() => app.OnShutdown(host)));
            }
            return 0;
        }

        /// <summary>Runs a command as a click on its button does: a new instance, Execute with the
        /// active document, then Idling while the add-in listens. The user answers from `answers`.</summary>
        public static Result RunCommand(Type type, UIApplication ui, TextReader answers, TextWriter log, out string message)
        {
            Result result = Result.Failed;
            message = "";
            using (new ScreenUser(answers, log))
            {
                IExternalCommand command = (IExternalCommand)Activator.CreateInstance(type);
                log.WriteLine("[host] running " + type.FullName);
                try
                {
                    result = command.Execute(Host.CommandData(ui), ref message, new ElementSet());
                }
                catch (Exception e)
                {
                    message = e.GetType().Name + ": " + e.Message;
                    log.WriteLine("[host] the command failed: " + e);
                }
                log.WriteLine("[host] Result: " + result);
                log.WriteLine("[host] message: " + message);
                int idling = 0;
                while (idling < MaxIdling)
                {
                    int raised = 0;
                    string outcome = Guard(() => { raised = Host.Idle(ui, 1); return Result.Succeeded; });
                    if (outcome != Result.Succeeded.ToString())
                    {
                        log.WriteLine("[host] an Idling handler of the add-in " + outcome);
                    }
                    if (raised == 0)
                    {
                        break;
                    }
                    idling++;
                }
                log.WriteLine("[host] Idling raised " + idling + " time(s)");
            }
            return result;
        }

        // the host survives what an add-in throws at it, and says what it was
        private static string Guard(Func<Result> call)
        {
            try
            {
                return call().ToString();
            }
            catch (Exception e)
            {
                Exception inner = e is TargetInvocationException && e.InnerException != null ? e.InnerException : e;
                string text = "failed: " + inner.GetType().Name + ": " + inner.Message;
                if (inner is TypeLoadException || inner.ToString().Contains("PresentationCore") || inner.ToString().Contains("System.Windows.Media"))
                {
                    text += " (if the type is of WPF: button images go through WPF, which Mono lacks; going on)";
                }
                return text;
            }
        }
    }
}

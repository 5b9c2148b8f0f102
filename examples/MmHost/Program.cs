/*
 * Main creates the host Application for the given edition, loads the map into it, finds the add-in
 * type by ProgId, creates it and calls OnConnection then OnStartupComplete. A hidden control then
 * gets its handle on the main thread, and a background thread hands each input line to Run through
 * ui.Invoke, so every command runs on the thread pumping messages. A quit, whether typed or
 * implied by the end of input, calls OnBeginShutdown and OnDisconnection and ends the loop.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using Extensibility;
using Elnerex.MindManager.Interop;
using Forms = System.Windows.Forms;

namespace MmHost
{
    // Plays the host's part: builds a map from an outline file, loads the add-in named by its
    // ProgId from the assemblies beside this program, and runs the commands read from standard
    // input on the user-interface thread while the WinForms message loop runs.
    //   MmHost.exe EDITION PROGID MAPFILE      (EDITION: an MmEdition name, e.g. mm_Professional)
    static class Program
    {
        /// <summary>
        /// Set once in Main before the reader thread starts.
        /// </summary>
        static Application host;
        static IDTExtensibility2 addIn;
        static Forms.Control ui;

        [STAThread]
        static int Main(string[] args)
        {
            if (args.Length != 3)
            {
                Console.Error.WriteLine("usage: MmHost.exe EDITION PROGID MAPFILE");
                return 2;
            }
            // Edition names match case-insensitively; an unknown name makes Enum.Parse throw.
            host = new Application((MmEdition)Enum.Parse(typeof(MmEdition), args[0], true));
            // The returned document is not kept; commands work on host.ActiveDocument.
            MapFile.Load(host, args[2]);
            Type type = FindAddIn(args[1]);
            if (type == null)
            {
                Console.Error.WriteLine("no add-in with the ProgId " + args[1] + " beside MmHost.exe");
                return 2;
            }
            addIn = (IDTExtensibility2)Activator.CreateInstance(type);
            Array custom = new object[0];
            addIn.OnConnection(host, ext_ConnectMode.ext_cm_Startup, null, ref custom);
            addIn.OnStartupComplete(ref custom);
            Console.WriteLine("loaded " + args[1] + " (" + host.Edition + ")");

            ui = new Forms.Control();
            // Creates the handle on this thread; Invoke needs it to run calls here.
            ui.CreateControl();
            // A background thread, so a reader blocked in Console.ReadLine does not keep the
            // process alive once the loop ends.
            new Thread(ReadInput) { IsBackground = true }.Start();
            Forms.Application.Run();
            return 0;
        }

        static Type FindAddIn(string progId)
        {
            foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
            {
                Type[] types;
                try { types = Assembly.LoadFrom(file).GetTypes(); }
                catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                catch (BadImageFormatException) { continue; }
                // A public class whose own ProgId attribute equals the text exactly; the first
                // match across the DLLs wins.
                Type found = types.FirstOrDefault(t => t.IsPublic && t.IsClass
                    && t.GetCustomAttributes(typeof(ProgIdAttribute), false).Cast<ProgIdAttribute>().Any(a => a.Value == progId));
                if (found != null) return found;
            }
            return null;
        }

        static void ReadInput()
        {
            string line;
            while ((line = Console.ReadLine()) != null)
            {
                string command = line;
                // Invoke blocks until Run finishes on the UI thread; true means quit ran, so the
                // reader stops.
                if ((bool)ui.Invoke(new Func<bool>(() => Run(command)))) return;
            }
            // End of input acts as quit, shutting the add-in down and ending the loop.
            ui.Invoke(new Func<bool>(() => Run("quit")));
        }

        // Runs one command; returns true after quit.
        static bool Run(string line)
        {
            string[] words = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0) return false;
            Console.WriteLine("> " + line);
            Document document = host.ActiveDocument;
            // Decided before the switch, so even a failing shutdown ends the loop.
            bool quit = words[0] == "quit";
            try
            {
                switch (words[0])
                {
                    case "commands":
                        int number = 0;
                        foreach (Command c in host.Commands)
                        {
                            c.QueryState(out bool enabled, out bool isChecked);
                            Console.WriteLine("{0,3} {1}{2} {3} \"{4}\"", ++number, enabled ? "enabled " : "disabled",
                                isChecked ? " checked" : "", c.Name, c.Caption.Replace("\n", " / "));
                        }
                        break;
                    case "click":
                        // A number indexes host.Commands directly; other text must equal a
                        // command's Name, or First throws.
                        Command command = int.TryParse(words[1], out int index) ? host.Commands[index]
                            : host.Commands.Cast<Command>().First(c => c.Name == words[1]);
                        Console.WriteLine(command.PerformClick() ? "clicked " + command.Name : command.Name + " is disabled");
                        break;
                    case "select":
                        document.Selection.RemoveAll();
                        // The old selection is cleared even when no indices follow; each index
                        // goes straight to document.Range().
                        foreach (string word in words.Skip(1)) document.Selection.Add(document.Range()[int.Parse(word)]);
                        break;
                    case "fire":
                        object source = words.Length > 3 && words[3] == "topic" ? (object)document.Selection.PrimaryTopic : document;
                        // Each event is fired twice, first with the before time and then with the
                        // after time; the source is the primary selected topic only when the
                        // fourth word is topic.
                        foreach (MmEventTime time in new[] { MmEventTime.mmEventTimeBefore, MmEventTime.mmEventTimeAfter })
                            if (words[1] == "ui") host.Events.FireUserInterfaceEvent(int.Parse(words[2]), time, source);
                            else host.Events.FireDocumentEvent(int.Parse(words[2]), time, source);
                        break;
                    case "print":
                        MapFile.Print(document, Console.Out);
                        break;
                    case "export":
                        // The filter is matched on the extension without its dot; if none matches,
                        // First throws and the catch below reports it.
                        string extension = Path.GetExtension(words[1]).TrimStart('.');
                        ExportFilter filter = host.ExportFilters.Cast<ExportFilter>().First(f => f.Extension == extension);
                        Console.WriteLine(filter.Run(document, words[1]) ? "exported " + words[1] : "export failed");
                        break;
                    case "quit":
                        Array custom = new object[0];
                        addIn.OnBeginShutdown(ref custom);
                        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
                        break;
                    default:
                        Console.WriteLine("commands | click N|NAME | select [N...] | fire doc|ui FLAG [topic] | print | export FILE | quit");
                        break;
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("error: " + e);
            }
            // Run executes on the UI thread via Invoke, so ExitThread ends that thread's message
            // loop.
            if (quit) Forms.Application.ExitThread();
            return quit;
        }
    }
}

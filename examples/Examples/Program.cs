/*
 * Picks an example by the first argument and runs it with the remaining arguments; a missing or
 * unknown name prints the list of names and exits with 2.
 */
using System;
using System.Collections.Generic;

namespace Examples
{
    // One short example a library part: `mono Examples.exe COMMAND ARGS...`.
    static class Program
    {
        /// <summary>
        /// Keys use the default ordinal string comparer, so command names are case-sensitive.
        /// </summary>
        static readonly Dictionary<string, Func<string[], int>> Commands = new Dictionary<string, Func<string[], int>>
        {
            { "hash", HashExample.Run },
            { "log", LogExample.Run },
            { "usagelog", UsageLogExample.Run },
            { "wildcat", WildcatExample.Run },
            { "glg", GlgExample.Run },
            { "swf2pdf", Swf2PdfExample.Run },
            { "x5", X5Example.Run },
        };

        static int Main(string[] args)
        {
            Func<string[], int> command;
            if (args.Length == 0 || !Commands.TryGetValue(args[0], out command))
            {
                Console.Error.WriteLine("usage: Examples.exe (" + string.Join("|", Commands.Keys) + ") ARGS...");
                return 2;
            }
            // Example: "hash a.txt" gives rest = ["a.txt"], and a lone command name gives an empty
            // array.
            string[] rest = new string[args.Length - 1];
            Array.Copy(args, 1, rest, 0, rest.Length);
            return command(rest);
        }
    }
}

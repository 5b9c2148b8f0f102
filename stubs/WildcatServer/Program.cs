// Stand-in for the file-sharing web service of part 011: `mono WildcatServer.exe PORT` serves it on
// http://127.0.0.1:PORT/ until stopped with Ctrl+C.
using System;
using System.Threading;

namespace WildcatServer
{
    static class Program
    {
        static int Main(string[] args)
        {
            int port;
            if (args.Length != 1 || !int.TryParse(args[0], out port))
            {
                Console.Error.WriteLine("usage: WildcatServer.exe PORT");
                return 2;
            }
            Server server = new Server { Log = Console.Out };
            server.Start(port);
            Console.WriteLine("Wildcat stand-in on " + server.Url + " (users ann@example.com and bob@example.com, password secret)");
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}

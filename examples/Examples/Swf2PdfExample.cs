using System;
using System.IO;
using Elnerex.TransformationServices;

namespace Examples
{
    // swf2pdf IN.swf OUT.pdf: one 800x600 PDF page that embeds the SWF as rich media, with the player image as poster.
    static class Swf2PdfExample
    {
        public static int Run(string[] args)
        {
            if (args.Length != 2)
            {
                Console.Error.WriteLine("usage: swf2pdf IN.swf OUT.pdf");
                return 2;
            }
            bool done;
            try
            {
                done = SwfToPdfConverter.CreatePdfFromSwf(args[0], args[1]);
            }
            catch (IOException e)
            {
                Console.WriteLine("failed: " + e.Message);
                return 1;
            }
            Console.WriteLine(done ? "wrote " + args[1] : "failed: " + args[1] + " not written");
            return done ? 0 : 1;
        }
    }
}

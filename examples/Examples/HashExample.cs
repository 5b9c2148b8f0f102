/*
 * Hashes one file with each of three EuHash flag settings, once from the whole byte array and once
 * from a freshly opened stream, and prints the two digests of each setting on adjacent lines so
 * they can be compared.
 */
using System;
using System.IO;
using Elnerex.IO.Hash;

namespace Examples
{
    // hash FILE: the EuHash of a file, from bytes and from a stream, safe and fast variants.
    static class HashExample
    {
        public static int Run(string[] args)
        {
            if (args.Length != 1)
            {
                Console.Error.WriteLine("usage: hash FILE");
                return 2;
            }
            byte[] bytes = File.ReadAllBytes(args[0]);
            // Each tuple is the printed label followed by the two flags passed to the EuHash
            // constructor.
            var variants = new[] { Tuple.Create("safe", false, false), Tuple.Create("fast", true, false), Tuple.Create("fast32", true, true) };
            foreach (var v in variants)
            {
                using (var hash = new EuHash(v.Item2, v.Item3))
                {
                    Console.WriteLine("{0,-7} bytes  {1}", v.Item1, Hex(hash.ComputeHash(bytes)));
                }
                using (var hash = new EuHash(v.Item2, v.Item3))
                using (var stream = File.OpenRead(args[0]))
                {
                    Console.WriteLine("{0,-7} stream {1}", v.Item1, Hex(hash.ComputeHash(stream)));
                }
            }
            return 0;
        }

        static string Hex(byte[] hash)
        {
            // BitConverter gives "AB-01" for the bytes 0xAB, 0x01; removing the dashes and
            // lowering the case gives "ab01".
            return BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant();
        }
    }
}

/*
 * Checks the hash providers in Elnerex.IO.Hash against fixed expected digests and against each
 * other. Input is a deterministic byte pattern of a given length, hashed as an array and as a
 * seekable stream. EuHash is also hashed through a non-seekable GZip stream, for each of its
 * constructor variants. Safe and unsafe implementations of one algorithm must agree, and a stream
 * hash must cover only the bytes from the stream's current position on.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using Elnerex.IO.Hash;
using Xunit;

namespace ElnerexIO.Tests
{
    public class HashTests
    {
        /// <summary>
        /// Byte i is (i * 7 + 3) truncated to a byte: 0 gives 3, 1 gives 10, and 37 gives 262,
        /// which wraps to 6.
        /// </summary>
        static byte[] Data(int n)
        {
            return Enumerable.Range(0, n).Select(i => (byte)(i * 7 + 3)).ToArray();
        }

        /// <summary>
        /// Lowercase hex with no separators, so { 0xAB, 0x01 } gives "ab01", matching the strings
        /// in the InlineData.
        /// </summary>
        static string Hex(byte[] b)
        {
            return BitConverter.ToString(b).Replace("-", "").ToLowerInvariant();
        }

        [Theory]
        [InlineData(0, "a9996899b4c75784bef4531188867079cee94154")]
        [InlineData(5, "c14e682e550a8b412fb84931b8b94bd6426ee5b3")]
        public void EuHashIsTheSameForEveryVariantAndInputKind(int n, string expected)
        {
            byte[] data = Data(n);
            var packed = new MemoryStream();
            // leaveOpen keeps packed usable after the compressor is disposed. Disposing flushes
            // the compressed bytes, which the loop later decompresses.
            using (var gzip = new GZipStream(packed, CompressionMode.Compress, true))
                gzip.Write(data, 0, n);
            foreach (var hash in new[] { new EuHash(false), new EuHash(true, false), new EuHash(true, true) })
            {
                Assert.Equal(expected, Hex(hash.ComputeHash(data)));
                Assert.Equal(expected, Hex(hash.ComputeHash(new MemoryStream(data))));
                // Each variant gets a new decompressing stream over the same bytes, so packed must
                // be rewound first.
                packed.Position = 0;
                // A stream that can't seek.
                Assert.Equal(expected, Hex(hash.ComputeHash(new GZipStream(packed, CompressionMode.Decompress, true))));
                // Hashing the array again after the stream inputs checks that a reused instance
                // still gives the same digest.
                Assert.Equal(expected, Hex(hash.ComputeHash(data)));
            }
        }

        [Fact]
        public void Lookup3MatchesReferenceHashlittle2()
        {
            foreach (IHashProvider hash in new IHashProvider[] { new Lookup3Hash(), new Lookup3HashUnsafe(false), new Lookup3HashUnsafe(true) })
            {
                // The first eight digest bytes are read with BitConverter in the machine's byte
                // order. All three implementations must match for the empty input, the 300-byte
                // array and a stream over the same bytes.
                Assert.Equal(0x8457c7b4996899a9UL, BitConverter.ToUInt64(hash.ComputeHash(Data(0)), 0));
                Assert.Equal(0x40bd70c3e121beacUL, BitConverter.ToUInt64(hash.ComputeHash(Data(300)), 0));
                Assert.Equal(0x40bd70c3e121beacUL, BitConverter.ToUInt64(hash.ComputeHash(new MemoryStream(Data(300))), 0));
            }
        }

        [Fact]
        public void OneAtATimeMatchesReferenceLookup2()
        {
            foreach (IHashProvider hash in new IHashProvider[] { new OneAtATimeHash(), new OneAtATimeHashUnsafe(true) })
            {
                // Same check with a four-byte value. Only the safe class and the unsafe class
                // constructed with true are compared.
                Assert.Equal(0x1153f4beU, BitConverter.ToUInt32(hash.ComputeHash(Data(0)), 0));
                Assert.Equal(0x5938a327U, BitConverter.ToUInt32(hash.ComputeHash(Data(300)), 0));
                Assert.Equal(0x5938a327U, BitConverter.ToUInt32(hash.ComputeHash(new MemoryStream(Data(300))), 0));
            }
        }

        [Fact]
        public void MurmurSafeAndUnsafeAgreeOnBytesAndStreams()
        {
            // The safe digest, eight bytes for each length, is the reference. The unsafe class
            // must match it both from an array and, using its parameterless constructor, from a
            // stream.
            foreach (int n in new[] { 0, 1, 2, 3, 4, 13, 300 })
            {
                byte[] expected = new Murmur2Hash().ComputeHash(Data(n));
                Assert.Equal(8, expected.Length);
                Assert.Equal(expected, new Murmur2HashUnsafe(true).ComputeHash(Data(n)));
                Assert.Equal(expected, new Murmur2HashUnsafe().ComputeHash(new MemoryStream(Data(n))));
            }
        }

        [Fact]
        public void StreamHashStartsAtTheStreamsPosition()
        {
            byte[] data = Data(40);
            var stream = new MemoryStream(data);
            // Starting at 11 means the stream hash must equal the hash of bytes 11 to 39 alone.
            // The position is set again before the EuHash check because the first hash has read
            // from the stream.
            stream.Position = 11;
            byte[] tail = data.Skip(11).ToArray();
            Assert.Equal(new Lookup3HashUnsafe(true).ComputeHash(tail), new Lookup3HashUnsafe(true).ComputeHash(stream));
            stream.Position = 11;
            Assert.Equal(Hex(new EuHash().ComputeHash(tail)), Hex(new EuHash().ComputeHash(stream)));
        }
    }
}

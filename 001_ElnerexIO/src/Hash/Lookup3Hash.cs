/*
 * Computes a 64-bit lookup3-style hash in managed code, from either a byte array or the rest of a
 * stream. Both public ComputeHash methods seed c and b from Lookup3Consts and pass them by
 * reference to a Hash overload. They then pack the returned pair into eight bytes, with b in the
 * low half and c in the high half. Each Hash overload consumes 12-byte blocks through Mix, folds
 * the last 1 to 12 bytes in little-endian order, and runs Final unless nothing is left. Apart from
 * the stream treatment, the class keeps no state between calls.
 */
using System;
using System.IO;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// A safe implementation of the Robert Jenkins lookup3 hashing algorithm.
    /// </summary>
    public class Lookup3Hash : IHashProvider
    {
        /// <summary>
        /// The two constructors that do not set this leave it at Leave, because Leave is the enum's
        /// zero value.
        /// </summary>
        private StreamTreatment _treatment;

        /// <summary>
        /// Initializes a new instance of the <see cref="Lookup3Hash"/> class when it does not support incremental hashing.
        /// </summary>
        public Lookup3Hash()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Lookup3Hash"/> class.
        /// </summary>
        /// <param name="do32bits">Not used by the safe implementation.</param>
        public Lookup3Hash(bool do32bits)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Lookup3Hash"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        public Lookup3Hash(StreamTreatment treatment)
        {
            _treatment = treatment;
        }

        /// <summary>
        /// Computes the hash incrementally.
        /// </summary>
        /// <param name="key">The key buffer.</param>
        /// <returns></returns>
        public byte[] ComputeHash(byte[] key)
        {
            // The seeds are passed by reference because Hash overwrites them with the final c and
            // b.
            uint pc = Lookup3Consts.InitValC;
            uint pb = Lookup3Consts.InitValB;
            Hash(key, key.Length, ref pc, ref pb);
            // b fills the low 32 bits and c the high 32 bits; BitConverter.GetBytes then writes
            // the eight bytes in the machine's byte order.
            ulong result = ((ulong)pb + ((ulong)pc << 32));
            return BitConverter.GetBytes(result);
        }

        /// <summary>
        /// Runs the same steps as the array overload but pulls bytes with ReadByte, so the stream
        /// advances by every byte consumed; length is the number of bytes the caller expects to
        /// remain.
        /// </summary>
        private static void Hash(Stream key, int length, ref uint pc, ref uint pb)
        {
            // The length is added into the start state, so keys that share a prefix but differ in
            // size start from different values; unchecked lets the sum wrap.
            int init = unchecked((int)Lookup3Consts.InitValABC + length + (int)pc);

            uint a, b, c;
            c = b = a = (uint)init;
            // Only c also takes the second seed; a and b start out equal.
            c += pb;

            // Strictly greater than 12 keeps the last block, even a full one, for the switch, so
            // it goes through Final instead of Mix: a 13-byte key takes one loop pass and leaves 1
            // byte, while a 12-byte key skips the loop entirely.
            while (length > 12)
            {
                a += (uint)key.ReadByte();
                a += (uint)key.ReadByte() << 8;
                a += (uint)key.ReadByte() << 16;
                a += (uint)key.ReadByte() << 24;

                b += (uint)key.ReadByte();
                b += (uint)key.ReadByte() << 8;
                b += (uint)key.ReadByte() << 16;
                b += (uint)key.ReadByte() << 24;

                c += (uint)key.ReadByte();
                c += (uint)key.ReadByte() << 8;
                c += (uint)key.ReadByte() << 16;
                c += (uint)key.ReadByte() << 24;

                Mix(ref a, ref b, ref c);
                length -= 12;
            }

            // The remaining 0 to 12 bytes are read in one call so the switch can index them the
            // way the array overload does.
            byte[] last = new byte[length];
            key.Read(last, 0, length);

            // Each case adds one byte at its little-endian position in a, b or c, then jumps to
            // the next lower case, so a length of 7 adds bytes 6 down to 0.
            switch (length)         /* all the cases now run straight through */
            {
                case 12: c += (uint)last[11] << 24; goto case 11;
                case 11: c += (uint)last[10] << 16; goto case 10;
                case 10: c += (uint)last[9] << 8; goto case 9;
                case 9: c += (uint)last[8]; goto case 8;
                case 8: b += (uint)last[7] << 24; goto case 7;
                case 7: b += (uint)last[6] << 16; goto case 6;
                case 6: b += (uint)last[5] << 8; goto case 5;
                case 5: b += (uint)last[4]; goto case 4;
                case 4: a += (uint)last[3] << 24; goto case 3;
                case 3: a += (uint)last[2] << 16; goto case 2;
                case 2: a += (uint)last[1] << 8; goto case 1;
                case 1: a += (uint)last[0]; break;

                // This case is reached only for an empty key, because the loop leaves 1 to 12
                // bytes for any longer one. Without Final, b returns as InitValABC plus InitValC
                // and c as that value plus InitValB, both wrapping.
                case 0:
                    pc = c;
                    pb = b;
                    return;
            }

            Final(ref a, ref b, ref c);
            pc = c;
            pb = b;
        }

        /// <summary>
        /// In the array form, key_index walks through key in 12-byte steps while length counts the
        /// bytes still to hash.
        /// </summary>
        private static void Hash(byte[] key, int length, ref uint pc, ref uint pb)
        {
            int init = unchecked((int)Lookup3Consts.InitValABC + length + (int)pc);

            uint a, b, c;
            c = b = a = (uint)init;
            c += pb;

            int key_index = 0;

            while (length > 12)
            {
                a += key[key_index];
                a += (uint)key[key_index + 1] << 8;
                a += (uint)key[key_index + 2] << 16;
                a += (uint)key[key_index + 3] << 24;

                b += key[key_index + 4];
                b += (uint)key[key_index + 5] << 8;
                b += (uint)key[key_index + 6] << 16;
                b += (uint)key[key_index + 7] << 24;

                c += key[key_index + 8];
                c += (uint)key[key_index + 9] << 8;
                c += (uint)key[key_index + 10] << 16;
                c += (uint)key[key_index + 11] << 24;

                Mix(ref a, ref b, ref c);
                length -= 12;
                key_index += 12;
            }

            // This is the same fall-through tail as in the stream overload, indexed from
            // key_index.
            switch (length)
            {
                case 12: c += (uint)key[key_index + 11] << 24; goto case 11;
                case 11: c += (uint)key[key_index + 10] << 16; goto case 10;
                case 10: c += (uint)key[key_index + 9] << 8; goto case 9;
                case 9: c += key[key_index + 8]; goto case 8;
                case 8: b += (uint)key[key_index + 7] << 24; goto case 7;
                case 7: b += (uint)key[key_index + 6] << 16; goto case 6;
                case 6: b += (uint)key[key_index + 5] << 8; goto case 5;
                case 5: b += key[key_index + 4]; goto case 4;
                case 4: a += (uint)key[key_index + 3] << 24; goto case 3;
                case 3: a += (uint)key[key_index + 2] << 16; goto case 2;
                case 2: a += (uint)key[key_index + 1] << 8; goto case 1;
                case 1: a += (uint)key[key_index]; break;

                case 0:
                    pc = c;
                    pb = b;
                    return;
            }

            Final(ref a, ref b, ref c);
            pc = c;
            pb = b;
        }

        /// <summary>
        /// Mixes the three words with six steps; each step subtracts one word, XORs in a left
        /// rotation of another and adds the third, using rotations of 4, 6, 8, 16, 19 and 4.
        /// </summary>
        private static void Mix(ref uint a, ref uint b, ref uint c)
        {
            uint k;

            k = 4;
            a -= c; a ^= Rot(ref c, ref k); c += b;
            k = 6;
            b -= a; b ^= Rot(ref a, ref k); a += c;
            k = 8;
            c -= b; c ^= Rot(ref b, ref k); b += a;
            k = 16;
            a -= c; a ^= Rot(ref c, ref k); c += b;
            k = 19;
            b -= a; b ^= Rot(ref a, ref k); a += c;
            k = 4;
            c -= b; c ^= Rot(ref b, ref k); b += a;
        }

        /// <summary>
        /// Rotates x left by k bits; every caller passes k between 4 and 25, so both shift counts
        /// stay between 7 and 28.
        /// </summary>
        private static uint Rot(ref uint x, ref uint k)
        {
            return (((x) << (int)k) | ((x) >> (32 - (int)k)));
        }

        /// <summary>
        /// Final mixing of a, b and c after the tail has been added; the callers keep only b and c.
        /// </summary>
        private static void Final(ref uint a, ref uint b, ref uint c)
        {
            uint k;

            k = 14;
            c ^= b; c -= Rot(ref b, ref k);
            k = 11;
            a ^= c; a -= Rot(ref c, ref k);
            k = 25;
            b ^= a; b -= Rot(ref a, ref k);
            k = 16;
            c ^= b; c -= Rot(ref b, ref k);
            k = 4;
            a ^= c; a -= Rot(ref c, ref k);
            k = 14;
            b ^= a; b -= Rot(ref a, ref k);
            k = 24;
            c ^= b; c -= Rot(ref b, ref k);
        }


        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream">The stream to compute hash.</param>
        /// <returns></returns>
        public byte[] ComputeHash(System.IO.Stream stream)
        {
            {
                // Leave hashes straight off the stream from its current position and leaves it
                // read to the end; the other treatment copies the remainder into an array and uses
                // the array overload. Both combine the bytes in the same way.
                if (_treatment == StreamTreatment.Leave)
                {
                    uint pc, pb;
                    ulong result;
                    pc = Lookup3Consts.InitValC;
                    pb = Lookup3Consts.InitValB;
                    // The remaining byte count is Length minus Position, so the stream must
                    // support Length.
                    Hash(stream, (int)(stream.Length - stream.Position), ref pc, ref pb);

                    result = (((ulong)pb) + ((ulong)pc << 32));
                    return BitConverter.GetBytes(result);
                }
                else
                {
                    // The buffer holds exactly the unread remainder, counted from the current
                    // position.
                    byte[] buf = new byte[stream.Length - stream.Position];
                    stream.Read(buf, 0, buf.Length);
                    return ComputeHash(buf);
                }
            }
        }


        #region IDisposable Members

        /// <summary>
        /// Cryptography resource cleanup.
        /// </summary>
        public void Dispose()
        {
        }

        #endregion
    }
}

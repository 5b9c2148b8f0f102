/*
 * Computes the same 64-bit lookup3-style hash through pointer arithmetic over a pinned byte array.
 * ComputeHash pins the key, passes raw pointers to the seeds into Hash, and packs b and c the same
 * way as the managed version. The do32bits flag chooses between loading whole 32-bit words in
 * machine byte order and building each word from bytes, least significant first. On a
 * little-endian machine both branches add the same values. Depending on the treatment, stream
 * input either goes to a stream overload of Hash with the remaining length or is first copied into
 * an array.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// An unsafe implementation of Robert Jenkins lookup3 hashing algorithm.
    /// </summary>
    public partial class Lookup3HashUnsafe : IHashProvider
    {
        private StreamTreatment _treatment;
        /// <summary>
        /// The parameterless and treatment-only constructors both default this to word reads.
        /// </summary>
        private bool _do32bits;

        /// <summary>
        /// Initializes a new instance of the <see cref="Lookup3HashUnsafe"/> class.
        /// </summary>
        public Lookup3HashUnsafe()
            : this(StreamTreatment.Leave)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Lookup3HashUnsafe"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        public Lookup3HashUnsafe(StreamTreatment treatment)
            : this(treatment, true)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="Lookup3HashUnsafe"/> class.
        /// </summary>
        /// <param name="do32bits">if set to <c>true</c>, the key is read in 32-bit words.</param>
        public Lookup3HashUnsafe(bool do32bits)
            : this(StreamTreatment.Leave, do32bits)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Lookup3HashUnsafe"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        /// <param name="do32bits">if set to <c>true</c>, the key is read in 32-bit words.</param>
        public Lookup3HashUnsafe(StreamTreatment treatment, bool do32bits)
        {
            _treatment = treatment;
            _do32bits = do32bits;
        }

        /// <summary>
        /// Computes the hash incrementally.
        /// </summary>
        /// <param name="key">The key buffer.</param>
        /// <returns></returns>
        public byte[] ComputeHash(byte[] key)
        {
            return ComputeHash_(key);
        }

        /// <summary>
        /// fixed pins key so the garbage collector cannot move it while Hash reads through the
        /// pointer. For an empty array the pointer is null, but a length of 0 sends Hash straight
        /// to case 0, which never dereferences it.
        /// </summary>
        private unsafe byte[] ComputeHash_(byte[] key)
        {
            uint pc = Lookup3Consts.InitValC;
            uint pb = Lookup3Consts.InitValB;
            fixed (void* uptr_key = key)
            {
                Hash(uptr_key, _do32bits, key.Length, &pc, &pb);
            }
            // pb widens to ulong, so c lands in the upper 32 bits and b in the lower 32.
            ulong result = pb + ((ulong)pc << 32);
            return BitConverter.GetBytes(result);
        }

        private unsafe byte[] ComputeHash_(System.IO.Stream stream)
        {
            uint pc = Lookup3Consts.InitValC;
            uint pb = Lookup3Consts.InitValB;
            // Passes the number of bytes from the current position to the end, together with the
            // word-mode flag, to the stream overload of Hash.
            Hash(stream, (int)(stream.Length - stream.Position), _do32bits, &pc, &pb);

            ulong result = (pb + ((ulong)pc << 32));
            return BitConverter.GetBytes(result);
        }

        private static unsafe void Hash(void* key, bool bits32, int length, uint* pc, uint* pb)
        {
            // The start state matches the managed version: a, b and c all begin at the first seed
            // plus the length plus the c seed, wrapping.
            int init = unchecked((int)Lookup3Consts.InitValABC + length + (int)(*pc));

            uint a, b, c;
            c = b = a = (uint)init;
            c += *pb;
             
            // Word mode reads each 12-byte block as three uint loads in machine byte order.
            if (bits32)
            {
                uint* uptr_key = (uint*)key;
                while (length > 12)
                {
                    a += uptr_key[0];
                    b += uptr_key[1];
                    c += uptr_key[2];
                    Mix(&a, &b, &c);
                    length -= 12;
                    uptr_key += 3;
                }

                // The tail loads the whole word that holds the last bytes and masks off the bytes
                // past the key; with 11 bytes left, the third word keeps its low three bytes,
                // which on a little-endian machine are key bytes 8 to 10.
                switch (length)
                {
                    case 12: c += uptr_key[2]; b += uptr_key[1]; a += uptr_key[0]; break;
                    case 11: c += uptr_key[2] & 0xffffff; b += uptr_key[1]; a += uptr_key[0]; break;
                    case 10: c += uptr_key[2] & 0xffff; b += uptr_key[1]; a += uptr_key[0]; break;
                    case 9: c += uptr_key[2] & 0xff; b += uptr_key[1]; a += uptr_key[0]; break;
                    case 8: b += uptr_key[1]; a += uptr_key[0]; break;
                    case 7: b += uptr_key[1] & 0xffffff; a += uptr_key[0]; break;
                    case 6: b += uptr_key[1] & 0xffff; a += uptr_key[0]; break;
                    case 5: b += uptr_key[1] & 0xff; a += uptr_key[0]; break;
                    case 4: a += uptr_key[0]; break;
                    case 3: a += uptr_key[0] & 0xffffff; break;
                    case 2: a += uptr_key[0] & 0xffff; break;
                    case 1: a += uptr_key[0] & 0xff; break;
                    // Only an empty key reaches this case, because the loop leaves 1 to 12 bytes
                    // for any longer key; the seeds are returned unmixed.
                    case 0:
                        *pc = c;
                        *pb = b;
                        return;
                }
            }
            else
            {
                // Byte mode builds each word from four bytes, least significant first, so its
                // result does not depend on the machine's byte order.
                byte* uptr_key = (byte*)key;
                while (length > 12)
                {
                    a += uptr_key[0];
                    a += (uint)uptr_key[1] << 8;
                    a += (uint)uptr_key[2] << 16;
                    a += (uint)uptr_key[3] << 24;

                    b += uptr_key[4];
                    b += (uint)uptr_key[5] << 8;
                    b += (uint)uptr_key[6] << 16;
                    b += (uint)uptr_key[7] << 24;

                    c += uptr_key[8];
                    c += (uint)uptr_key[9] << 8;
                    c += (uint)uptr_key[10] << 16;
                    c += (uint)uptr_key[11] << 24;

                    Mix(&a, &b, &c);
                    length -= 12;
                    uptr_key += 12;
                }

                // Falls through from the highest remaining byte down to byte 0, adding each byte
                // at its little-endian position.
                switch (length)
                {
                    case 12: c += (uint)uptr_key[11] << 24; goto case 11;
                    case 11: c += (uint)uptr_key[10] << 16; goto case 10;
                    case 10: c += (uint)uptr_key[9] << 8; goto case 9;
                    case 9: c += uptr_key[8]; goto case 8;
                    case 8: b += (uint)uptr_key[7] << 24; goto case 7;
                    case 7: b += (uint)uptr_key[6] << 16; goto case 6;
                    case 6: b += (uint)uptr_key[5] << 8; goto case 5;
                    case 5: b += uptr_key[4]; goto case 4;
                    case 4: a += (uint)uptr_key[3] << 24; goto case 3;
                    case 3: a += (uint)uptr_key[2] << 16; goto case 2;
                    case 2: a += (uint)uptr_key[1] << 8; goto case 1;
                    case 1: a += uptr_key[0]; break;
                    case 0:
                        *pc = c;
                        *pb = b;
                        return;
                }
            }


            // Final runs for every non-empty key, and then b and c are written back through the
            // seed pointers.
            Final(&a, &b, &c);
            *pc = c;
            *pb = b;
        }

        /// <summary>
        /// Pointer form of the managed Mix, with the same subtract, XOR-rotate and add steps and
        /// rotations of 4, 6, 8, 16, 19 and 4.
        /// </summary>
        private static unsafe void Mix(uint* a, uint* b, uint* c)
        {
            uint k;

            k = 4;
            *a -= *c; *a ^= Rot(c, &k); *c += *b;
            k = 6;
            *b -= *a; *b ^= Rot(a, &k); *a += *c;
            k = 8;
            *c -= *b; *c ^= Rot(b, &k); *b += *a;
            k = 16;
            *a -= *c; *a ^= Rot(c, &k); *c += *b;
            k = 19;
            *b -= *a; *b ^= Rot(a, &k); *a += *c;
            k = 4;
            *c -= *b; *c ^= Rot(b, &k); *b += *a;

        }

        /// <summary>
        /// Rotates *x left by *k bits; every caller keeps k between 4 and 25.
        /// </summary>
        private static unsafe uint Rot(uint* x, uint* k)
        {
            return (((*x) << (int)(*k)) | ((*x) >> (32 - (int)(*k))));
        }

        /// <summary>
        /// Final mixing with rotations of 14, 11, 25, 16, 4, 14 and 24, matching the managed
        /// version step for step.
        /// </summary>
        private static unsafe void Final(uint* a, uint* b, uint* c)
        {
            uint k;

            k = 14;
            *c ^= *b; *c -= Rot(b, &k);
            k = 11;
            *a ^= *c; *a -= Rot(c, &k);
            k = 25;
            *b ^= *a; *b -= Rot(a, &k);
            k = 16;
            *c ^= *b; *c -= Rot(b, &k);
            k = 4;
            *a ^= *c; *a -= Rot(c, &k);
            k = 14;
            *b ^= *a; *b -= Rot(a, &k);
            k = 24;
            *c ^= *b; *c -= Rot(b, &k);
        }

        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream">The stream to compute hash.</param>
        /// <returns></returns>
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "0#", Justification = "false positive")]
        public byte[] ComputeHash(System.IO.Stream stream)
        {
            // Leave lets the stream overload of Hash read directly from the current position;
            // otherwise the remainder is copied into an array and hashed through the pinned path.
            // Both paths read Length.
            if (_treatment == StreamTreatment.Leave)
            {
                return ComputeHash_(stream);
            }
            else
            {
                byte[] buf = new byte[stream.Length - stream.Position];
                stream.Read(buf, 0, buf.Length);
                return ComputeHash_(buf);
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

/*
 * Computes a 32-bit additive hash over a pinned buffer and returns it as four bytes. Input flows
 * through ComputeHash_ to One_At_A_Time1, which pins the _1AT field. It passes that field's
 * address and a fresh second sum to the static One_At_A_Time2, which adds the key into a word by
 * word, keeps a running total of a in b, and applies closing shifts. _1AT is instance state
 * carried into each call and reset to its seed when _step is not Init, so calls on one instance
 * must not overlap. do32bits chooses between word loads in machine byte order and words built from
 * bytes, least significant first.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// Unsafe implementation of Bob Jenkins One-At-A-Time hashing algorithm.
    /// </summary>
    /// <remarks>
    /// This class is not thread-safe.
    /// </remarks>
    public class OneAtATimeHashUnsafe : IHashProvider
    {
        /// <summary>
        /// This accumulator becomes the returned hash; inside One_At_A_Time2 it is the value a.
        /// </summary>
        private uint _1AT;
        private StreamTreatment _treatment;

        private bool _do32bits;

        private enum Steps
        {
            Init = 0,
            NonFinal,
            Final 
        }
        /// <summary>
        /// _step is Init only until the first hash; ComputeHash_ leaves it at Final, so later calls
        /// reset _1AT first.
        /// </summary>
        private Steps _step;

        /// <summary>
        /// Initializes a new instance of the <see cref="OneAtATimeHashUnsafe"/> class.
        /// </summary>
        public OneAtATimeHashUnsafe()
            : this(StreamTreatment.Leave, false)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="OneAtATimeHashUnsafe"/> class.
        /// </summary>
        /// <param name="do32bits">if set to <c>true</c>, algorithm will produce 4 byte hashes.</param>
        public OneAtATimeHashUnsafe(bool do32bits)
            : this(StreamTreatment.Leave, do32bits)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="OneAtATimeHashUnsafe"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        /// <param name="do32bits">if set to <c>true</c>, algorithm will produce 4 byte hashes.</param>
        public OneAtATimeHashUnsafe(StreamTreatment treatment, bool do32bits)
        {
            _1AT = OneAtATimeConsts.InitVal;
            _do32bits = do32bits;
            _treatment = treatment;
            _step = Steps.Init;
        }

        /// <summary>
        /// Computes the hash for the key passed in.
        /// </summary>
        /// <param name="key">Key buffer.</param>
        /// <returns></returns>
        public byte[] ComputeHash(byte[] key)
        {
            // Resets the accumulator on every call after the first; _step stays Final here, so the
            // reset repeats on each later call.
            if (_step != Steps.Init)
                _1AT = OneAtATimeConsts.InitVal;
            ComputeHash_(key);
            return BitConverter.GetBytes(_1AT);
        }

        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream">Stream to compute hash.</param>
        /// <returns></returns>
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "0#", Justification = "false positive")]
        public byte[] ComputeHash(System.IO.Stream stream)
        {
            // Stream hashing also sets _step back to Init before any reading starts.
            if (_step != Steps.Init)
            {
                _1AT = OneAtATimeConsts.InitVal;
                _step = Steps.Init;
            }
            // Leave reads the stream from its current position in passes and leaves it at the end;
            // the other treatment copies the remainder into a single array.
            if (_treatment == StreamTreatment.Leave)
            {
                ComputeHash_(stream);
            }
            else
            {
                byte[] buf = new byte[stream.Length - stream.Position];
                stream.Read(buf, 0, buf.Length);
                ComputeHash_(buf);
            }
            return BitConverter.GetBytes(_1AT);
        }

        /// <summary>
        /// Pinning key lets One_At_A_Time1 read it through a raw pointer; an empty array gives a
        /// length of 0, which goes straight to the write-back.
        /// </summary>
        private unsafe void ComputeHash_(byte[] key)
        {
            fixed (void* uptr_key = key)
                One_At_A_Time1(uptr_key, _do32bits, key.Length);
            _step = Steps.Final;
        }

        private unsafe void ComputeHash_(System.IO.Stream stream)
        {
            int update_length;
            Steps tmp;
            do
            {
                // Each pass reads at most Int32.MaxValue / 2 bytes, so a remainder smaller than
                // that is handled in a single pass.
                update_length = stream.Length - stream.Position > Int32.MaxValue / 2 ? Int32.MaxValue / 2 : (int)(stream.Length - stream.Position);
                byte[] buf = new byte[update_length];
                tmp = _step;
                // When more than one pass's worth remains, the pass is marked NonFinal and the
                // loop repeats. Each pass still applies the closing shifts, and its result in _1AT
                // carries into the next pass.
                if (tmp != Steps.Final && stream.Length - stream.Position > Int32.MaxValue / 2)
                    tmp = Steps.NonFinal;
                stream.Read(buf, 0, update_length);
                fixed (void* uptr_buf = buf)
                    One_At_A_Time1(uptr_buf, _do32bits, buf.Length, tmp == Steps.Init);
            } while (tmp == Steps.NonFinal);
            _step = Steps.Final;
        }

        /// <summary>
        /// All three step values start the second sum at InitValAB. The address of _1AT is taken
        /// under fixed because the field lives in a movable object.
        /// </summary>
        private unsafe void One_At_A_Time1(void* key, bool bits32, int length, bool first = false )
        {
            uint pb;
            switch (_step)
            {
                case Steps.Init:
                    pb = OneAtATimeConsts.InitValAB;
                    break;
                case Steps.NonFinal:
                    pb = OneAtATimeConsts.InitValAB;
                    break;
                case Steps.Final:
                    pb = OneAtATimeConsts.InitValAB;
                    break;
                default:
                    throw new InvalidOperationException("Invalid Steps");
            }
            fixed (uint* ptr_1AT = &_1AT)
                One_At_A_Time2(key, bits32, length, ptr_1AT, &pb, ref _step);
        }

        /// <summary>
        /// a starts from the caller's accumulator and b from the second sum; a only ever has key
        /// words added to it, while b adds the running a after each word.
        /// </summary>
        private static unsafe void One_At_A_Time2(void* key, bool bits32, int length, uint* iA, uint* iB, ref Steps step)
        {
            uint a, b;
            a = *iA;
            b = *iB;

            if (bits32)
            {
                uint* uptr_key = (uint*)key;
                // Strictly greater than 4 keeps the last 1 to 4 bytes for the switch, so an 8-byte
                // key takes one loop pass and then case 4.
                while (length > 4)
                {
                    a += *uptr_key;
                    b += a;
                    length -= 4;
                    uptr_key += 1;
                }

                // Word mode adds the last word once, masking off bytes past the key; with 3 bytes
                // left, the low three bytes are kept.
                switch (length)
                {
                    case 4: b += a; a += *uptr_key; break;
                    case 3: b += a; a += *uptr_key & 0xffffff; break;
                    case 2: b += a; a += *uptr_key & 0xffff; break;
                    case 1: b += a; a += *uptr_key & 0xff; break;
                    // Length 0 occurs only for an empty key; the values are written back without
                    // the closing shifts.
                    default:
                        *iA = a;
                        *iB = b;
                        return;
                }
            }
            else
            {
                // Byte mode builds each loop word from bytes, least significant first, independent
                // of the machine's byte order.
                byte* uptr_key = (byte*)key;
                while (length > 4)
                {
                    a += *uptr_key;
                    a += (uint)uptr_key[1] << 8;
                    a += (uint)uptr_key[2] << 16;
                    a += (uint)uptr_key[3] << 24;
                    b += a;

                    length -= 4;
                    uptr_key += 4;
                }

                // This tail falls through, so b += a runs once per remaining byte while a gets
                // each byte at its little-endian position; with 3 bytes left, cases 3, 2 and 1 all
                // run.
                switch (length)
                {
                    case 4: b += a; a += (uint)uptr_key[3] << 24; goto case 3;
                    case 3: b += a; a += (uint)uptr_key[2] << 16; goto case 2;
                    case 2: b += a; a += (uint)uptr_key[1] << 8; goto case 1;
                    case 1: b += a; a += *uptr_key; break;
                    default:
                        *iA = a;
                        *iB = b;
                        return;
                }
            }
             // The closing shifts apply to a and b alike; only a is written back to _1AT, while b
             // goes back to the local pb in One_At_A_Time1.
             a += (uint)a << 3;
             b += (uint)b << 3;  
             a ^= (uint)a >> 11;
             b ^= (uint)b >> 11;
             a += (uint)a << 15;
             b += (uint)b << 15;
            
            *iA = a;
            *iB = b;
        }

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {}
        #endregion
    }
}

using System;
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// Unsafe implementation of Austin Appleby Murmur2 hashing algorithm.
    /// </summary>
    public class Murmur2HashUnsafe : IHashProvider
    {
        private StreamTreatment _treatment;
        private bool _do32bits;

        /// <summary>
        /// Initializes a new instance of the <see cref="Murmur2HashUnsafe"/> class.
        /// </summary>
        public Murmur2HashUnsafe()
            : this(StreamTreatment.Leave)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="Murmur2HashUnsafe"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        public Murmur2HashUnsafe(StreamTreatment treatment)
            : this(treatment, true)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="Murmur2HashUnsafe"/> class.
        /// </summary>
        /// <param name="do32bits">if set to <c>true</c> [do32bits].</param>
        public Murmur2HashUnsafe(bool do32bits)
            : this(StreamTreatment.Leave, do32bits)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="Murmur2HashUnsafe"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        /// <param name="do32bits">if set to <c>true</c> [do32bits].</param>
        public Murmur2HashUnsafe(StreamTreatment treatment, bool do32bits)
        {
            _treatment = treatment;
            _do32bits = do32bits;
        }

        /// <summary>
        /// Computes the hash for the key passed in.
        /// </summary>
        /// <param name="key">Key buffer.</param>
        /// <returns></returns>
        public byte[] ComputeHash(byte[] key)
        {
            return ComputeHash_(key);
        }

        private unsafe byte[] ComputeHash_(byte[] key)
        {
            fixed (void* uptr_key = key)
                return BitConverter.GetBytes(Murmur2(uptr_key, _do32bits, key.Length, Murmur2Consts.Seed));
        }

        private unsafe byte[] ComputeHash_(System.IO.Stream stream)
        {

            int update_length = stream.Length - stream.Position > Int32.MaxValue / 2 ? Int32.MaxValue / 2 : (int)(stream.Length - stream.Position);
            byte[] buf = new byte[update_length];
            stream.Read(buf, 0, update_length);

            uint hashid = Murmur2Consts.Seed;
            fixed (void* uptr_buf = buf)
                    hashid = Murmur2(uptr_buf, _do32bits, buf.Length, hashid);

            while (stream.Length - stream.Position > 0)
            {
                update_length = stream.Length - stream.Position > Int32.MaxValue / 2 ? Int32.MaxValue / 2 : (int)(stream.Length - stream.Position);
                buf = new byte[update_length];
                stream.Read(buf, 0, update_length);
                fixed (void* uptr_buf = buf)
                    hashid = Murmur2(uptr_buf, _do32bits, buf.Length, hashid);
            } 
            return BitConverter.GetBytes(hashid);
        }

        // Austin Appleby's Murmur2 algorithm.
        // Note that this was originally a 32-bit algorithm.
        private static unsafe uint Murmur2(void* key, bool bits32, int length, uint seed)
        {
            uint hashid;
            const uint m = Murmur2Consts.InitValM;
            const int r = Murmur2Consts.InitValR;

            if (bits32)
            {
                hashid = seed ^ (uint)length;
                uint* uptr_key = (uint*)key;
                while (length >= 4)
                {
                    uint k = *uptr_key;
                    k *= m;
                    k ^= k >> r;
                    k *= m;
                    hashid *= m;
                    hashid ^= k;

                    length -= 4;
                    uptr_key += 1;
                }

                byte* uptr_tail = (byte*)uptr_key;
                switch (length)
                {
                    case 3: hashid ^= (uint)uptr_tail[2] << 16; goto case 2;
                    case 2: hashid ^= (uint)uptr_tail[1] << 8; goto case 1;
                    case 1: hashid ^= (uint)uptr_tail[0]; hashid *= m; break;
                }

                hashid ^= hashid >> 13;
                hashid *= m;
                hashid ^= hashid >> 15;
            }
            else
            {
                uint length2 = (uint)length;
                hashid = seed ^ length2;

                uint* uptr_key = (uint*)key;
                while (length2 >= 4)
                {
                    uint k = *uptr_key;

                    k *= m;
                    k ^= k >> r;
                    k *= m;

                    hashid *= m;
                    hashid ^= k;

                    length2 -= 4;
                    uptr_key += 1;
                }

                byte* uptr_key1 = (byte*)uptr_key;
                switch (length2)
                {
                    case 3: hashid ^= (uint)uptr_key1[2] << 16; goto case 2;
                    case 2: hashid ^= (uint)uptr_key1[1] << 8; goto case 1;
                    case 1: hashid ^= (uint)uptr_key1[0]; hashid *= m; break;
                };

                hashid ^= hashid >> 13;
                hashid *= m;
                hashid ^= hashid >> 15;
            }

            return hashid;
        }

        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream">Stream to compute hash on.</param>
        /// <returns></returns>
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "0#", Justification = "false positive")]
        public byte[] ComputeHash(System.IO.Stream stream)
        {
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
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
        }

        #endregion
    }
}

/*
 * Computes a 32-bit Murmur2-style hash in managed code and returns it as four bytes. Each public
 * ComputeHash resets _hashid to the seed, runs the static Murmur2 over the input and returns
 * _hashid. The instance field carries the result between those steps, so calls on one instance
 * must not overlap. Under Leave, seekable streams are hashed in place in passes of at most
 * Int32.MaxValue / 2 bytes, each seeded with the previous pass's result, and their position is
 * then restored. Any other stream is first copied into memory in 64-byte chunks.
 */
using System;
using System.Diagnostics;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// A safe implementation of Austin Appleby Murmur2 hashing algorith.
    /// </summary>
    /// <remarks>
    /// This class is not thread-safe.
    /// </remarks>
    public class Murmur2Hash : IHashProvider
    {
        private StreamTreatment _treatment;
        /// <summary>
        /// _step stays at Init until the first array hash; array hashing moves it to Final, after
        /// which each public call resets the seed up front.
        /// </summary>
        private enum Steps
        {
            Init = 0,
            NonFinal,
            Final
        }
        private Steps _step;
        private uint _hashid;
        private uint _length; // must be 32bits at least

        /// <summary>
        /// The chunk size used when a stream is copied into memory.
        /// </summary>
        private enum Chunks
        {
            Size = 64,
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Murmur2Hash"/> class.
        /// </summary>
        public Murmur2Hash()
            : this(StreamTreatment.Leave)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="Murmur2Hash"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        public Murmur2Hash(StreamTreatment treatment)
        {
            _treatment = treatment;
            _step = Steps.Init;
            // Checks that uint has at least 32 bits; Debug.Assert runs only in debug builds.
            Debug.Assert(sizeof(uint) >= 4);

            _hashid = Murmur2Consts.Seed;
        }

        /// <summary>
        /// Computes the hash for the key passed in.
        /// </summary>
        /// <param name="key">Key to compute hash on.</param>
        /// <returns></returns>
        public byte[] ComputeHash(byte[] key)
        {
            if( _step != Steps.Init )
                _hashid = Murmur2Consts.Seed;
            ComputeHash_( key );
            return BitConverter.GetBytes( _hashid );
        }

        private void ComputeHash_(byte[] key)
        {
            Murmur2( key, key.Length );
            _step = Steps.Final;
        }

        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream">The stream to compute hash.</param>
        /// <returns></returns>
        public byte[] ComputeHash(System.IO.Stream stream)
        {
            if (_step != Steps.Init)
                _hashid = Murmur2Consts.Seed;
            // Under Leave, a seekable stream is read in place and then returned to its starting
            // position; any other stream is drained to its end into a MemoryStream first.
            if ( _treatment == StreamTreatment.Leave && stream.CanSeek)
            {
                long pos = stream.Position;
                ComputeHash_(stream);
                stream.Seek(pos, System.IO.SeekOrigin.Begin);
            }
            else
            {
                System.IO.MemoryStream ms = new System.IO.MemoryStream();
                byte[] chunk = new byte[(int)Chunks.Size];
                int read;
                while ((read = stream.Read(chunk, 0, chunk.Length)) > 0)
                    ms.Write(chunk, 0, read);
                ComputeHash_(ms.ToArray());
            }
            return BitConverter.GetBytes(_hashid);
        }

        private void ComputeHash_(System.IO.Stream stream)
        {

            // Each pass is capped at Int32.MaxValue / 2 bytes; a shorter remainder is read whole
            // in one pass and gives the same value as hashing those bytes as an array.
            int update_length = stream.Length - stream.Position > Int32.MaxValue / 2 ? Int32.MaxValue / 2 : (int)(stream.Length - stream.Position);
            byte[] buf = new byte[update_length];
            stream.Read(buf, 0, update_length);

            _hashid = Murmur2Consts.Seed;
            // The first pass always starts from the seed.
            _hashid = Murmur2(buf, buf.Length, _hashid);

            // Later passes are chained: each one feeds the previous hash in as its seed, so the
            // second part of a stream one and a half caps long is hashed starting from the first
            // part's result.
            while (stream.Length - stream.Position > 0)
            {
                update_length = stream.Length - stream.Position > Int32.MaxValue / 2 ? Int32.MaxValue / 2 : (int)(stream.Length - stream.Position);
                buf = new byte[update_length];
                stream.Read(buf, 0, update_length);
                _hashid = Murmur2(buf, buf.Length, _hashid);
            }
        }

        /// <summary>
        /// Every valid step resets _hashid to the seed before hashing, so an array's result depends
        /// only on the key.
        /// </summary>
        private void Murmur2(byte[] key, int length)
        {
            switch (_step)
            {
                case Steps.Init:
                    _hashid = Murmur2Consts.Seed;
                    break;
                case Steps.NonFinal:
                    _hashid = Murmur2Consts.Seed;
                    break;
                case Steps.Final:
                    _hashid = Murmur2Consts.Seed;
                    break;
                default:
                    throw new InvalidOperationException("Invalid Steps");
            }
            _hashid = Murmur2(key, length, _hashid);
        }

        /// <summary>
        /// First the length is XORed into the seed. Then each 4-byte block, assembled least
        /// significant byte first, is multiplied by m, XORed with itself shifted right by r and
        /// multiplied by m again. It is XORed into hashId after hashId has been multiplied by m.
        /// </summary>
        private static uint Murmur2(byte[] key, int length, uint hashId )
        {
            const uint m = Murmur2Consts.InitValM;
            const int r = Murmur2Consts.InitValR;

            uint length2 = (uint)length;
            hashId ^= length2;

            int index = 0;
            while (length2 >= 4)
            {
                uint scrambled = (uint)key[index + 3] * 0x1000000 + (uint)key[index + 2] * 0x10000 + (uint)key[index + 1] * 0x100 + (uint)key[index + 0];

                scrambled *= m;
                scrambled ^= (scrambled >> r);
                scrambled *= m;

                hashId *= m;
                hashId ^= scrambled;

                index += 4;
                length2 -= 4;
            }

            // The last 1 to 3 bytes are XORed in at their little-endian positions and followed by
            // one multiply, which is skipped when no bytes remain. For a 7-byte key, one block is
            // processed and case 3 then folds in bytes 6, 5 and 4.
            switch (length2)
            {
                case 3: hashId ^= (uint)key[index + 2] * 0x10000; goto case 2;
                case 2: hashId ^= (uint)key[index + 1] * 0x100; goto case 1;
                case 1: hashId ^= key[index + 0]; hashId *= m; break;
            };

            // The closing shift-XOR, multiply, shift-XOR runs for every input; for an empty key
            // the result is these steps applied to the seed XOR 0.
            hashId ^= (hashId >> 13);
            hashId *= m;
            hashId ^= (hashId >> 15);

            return hashId;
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

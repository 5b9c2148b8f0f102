using System;
using System.IO;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// Computes 20-byte hash based on Lookup3, OneAtATime and Murmur2 hashing algorithms.
    /// </summary>
    public class EuHash : IHashProvider
    {
        private StreamTreatment _treatment;
        private byte[] _result;
        private IHashProvider _lookup3;
        private IHashProvider _oneAaT;
        private IHashProvider _murmur;


        /// <summary>
        /// Initializes a new instance of the <see cref="EuHash"/> class.
        /// </summary>
        public EuHash()
            : this(true, true)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="EuHash"/> class.
        /// </summary>
        /// <param name="fastCode">if set to <c>true</c> implementation uses unsafe code.</param>
        public EuHash(bool fastCode)
            : this(fastCode, false)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="EuHash"/> class.
        /// </summary>
        /// <param name="fastCode">if set to <c>true</c> implementation uses unsafe code.</param>
        /// <param name="do32bits">if set to <c>true</c> the unsafe algorithms read keys in 32-bit words.</param>
        public EuHash(bool fastCode, bool do32bits)
            :this(fastCode, do32bits, StreamTreatment.Leave)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="EuHash"/> class.
        /// </summary>
        /// <param name="fastCode">if set to <c>true</c> implementation uses unsafe code.</param>
        /// <param name="do32bits">if set to <c>true</c> the unsafe algorithms read keys in 32-bit words.</param>
        /// <param name="treatment">The treatment.</param>
        public EuHash(bool fastCode, bool do32bits, StreamTreatment treatment)
        {
            _result = new byte[20];
            _treatment = treatment;
            if (fastCode)
            {
                _oneAaT = new OneAtATimeHashUnsafe(do32bits);
                _lookup3 = new Lookup3HashUnsafe(do32bits);
                _murmur = new Murmur2HashUnsafe(do32bits);
            }
            else
            {
                _oneAaT = new OneAtATimeHash();
                _lookup3 = new Lookup3Hash();
                _murmur = new Murmur2Hash();
            }
        }

        /// <summary>
        /// Computes the hash for the key passed in.
        /// </summary>
        /// <param name="key"></param>
        public byte[] ComputeHash(byte[] key)
        {
            byte[] lookup3 = _lookup3.ComputeHash(key);
            byte[] oneAt = _oneAaT.ComputeHash(key);
            byte[] murmur = _murmur.ComputeHash(key);
            Combine(lookup3, oneAt, murmur);
            return _result;
        }

        private void Combine(byte[] lookup3, byte[] oneAt, byte[] murmur)
        {
            lookup3.CopyTo(_result, 0);
            oneAt.CopyTo(_result, 8);
            murmur.CopyTo(_result, 12);
        }

        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream">Stream to compute hash</param>
        public byte[] ComputeHash(System.IO.Stream stream)
        {
            if (_treatment == StreamTreatment.Leave && stream.CanSeek)
            {
                long pos = stream.Position;
                byte[] lookup3 = _lookup3.ComputeHash(stream);
                stream.Seek(pos, SeekOrigin.Begin);
                byte[] oneAt = _oneAaT.ComputeHash(stream);
                stream.Seek(pos, SeekOrigin.Begin);
                byte[] murmur = _murmur.ComputeHash(stream);
                Combine(lookup3, oneAt, murmur);
                return _result;
            }
            else
            {
                // non-seekable storage forces use of a buffer
                using (MemoryStream ms = new MemoryStream())
                {
                    byte[] chunk = new byte[4096];
                    int n;
                    while ((n = stream.Read(chunk, 0, chunk.Length)) > 0)
                        ms.Write(chunk, 0, n);
                    return ComputeHash(ms.ToArray());
                }
            }
        }

        /// <summary>
        /// Returns hash.
        /// </summary>
        public byte[] Result { get { return _result; } }

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
            _result = null;
        }

        #endregion
    }
}

using System;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// Safe implementation of Bob Jenkins One-At-A-Time hash.
    /// </summary>
    /// <remarks>
    /// This class is not thread-safe.
    /// </remarks>
    public class OneAtATimeHash : IHashProvider
    {
        private uint _1AT;
        private StreamTreatment _treatment;

        private enum Steps
        {
            Init = 0,
            NonFinal,
            Final
        }
        private Steps _step;

        /// <summary>
        /// Initializes a new instance of the <see cref="OneAtATimeHash"/> class.
        /// </summary>
        public OneAtATimeHash()
            : this(StreamTreatment.Leave)
        {}

        /// <summary>
        /// Initializes a new instance of the <see cref="OneAtATimeHash"/> class.
        /// </summary>
        /// <param name="treatment">The treatment.</param>
        public OneAtATimeHash(StreamTreatment treatment)
        {
            _1AT = OneAtATimeConsts.InitVal;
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
            if (_step != Steps.Init)
                _1AT = OneAtATimeConsts.InitVal;
            ComputeHash_(key);
            return BitConverter.GetBytes(_1AT);
        }

        private void ComputeHash_(byte[] key)
        {
            if (key != null)
                One_At_A_Time(key);
        }

        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream">Stream to compute Hash.</param>
        /// <returns></returns>
        public byte[] ComputeHash(System.IO.Stream stream)
        {
            if (_step != Steps.Init)
            {
                _1AT = OneAtATimeConsts.InitVal;
                _step = Steps.Init;
            }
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

        private void ComputeHash_(System.IO.Stream stream)
        {
            int writesize;
            Steps tmp;
            const int size = (int)Chunks.Size;
            byte[] buf;
            do
            {
                writesize = stream.Length - stream.Position > size ? size : (int)(stream.Length - stream.Position);
                buf = new byte[writesize];
                tmp = _step;
                if (stream.Length - stream.Position > size)
                    tmp = Steps.NonFinal;
                stream.Read(buf, 0, writesize);
                One_At_A_Time(buf, tmp != Steps.NonFinal);
            } while (tmp == Steps.NonFinal);

        }

        private enum Chunks
        {
            Size = 64,
        }

        private void One_At_A_Time(byte[] x, bool final = true)
        {
            int len;
            int i;
            len = x.Length;
            for (i = 0; i < len; ++i)
            {
                _1AT += x[i];
                _1AT += _1AT << 10;
                _1AT ^= _1AT >> 6;
            }
            _step = Steps.Final;
            if (!final)
                return;

            _1AT += _1AT << 3;
            _1AT ^= _1AT >> 11;
            _1AT += _1AT << 15;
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

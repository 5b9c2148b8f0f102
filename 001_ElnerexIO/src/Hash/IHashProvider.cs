using System;
using System.IO;

namespace Elnerex.IO.Hash
{
    /// <summary>
    /// Interface for hash providers.
    /// </summary>
    public interface IHashProvider : IDisposable
    {
        /// <summary>
        /// Computes the hash of the entire <param name="key"/> buffer.
        /// </summary>
        byte[] ComputeHash( byte[] key );

        /// <summary>
        /// Computes the hash of the entire stream.
        /// </summary>
        /// <param name="stream"></param>
        byte[] ComputeHash( Stream stream );
    }
}

using System.IO;

namespace Elnerex.IO.Hash
{
    public partial class Lookup3HashUnsafe
    {
        /// <summary>
        /// Hashes <paramref name="length"/> bytes read from the stream's current position.
        /// </summary>
        private static unsafe void Hash(Stream stream, int length, bool bits32, uint* pc, uint* pb)
        {
            byte[] key = new byte[length];
            stream.Read(key, 0, length);
            fixed (void* uptr_key = key)
            {
                Hash(uptr_key, bits32, length, pc, pb);
            }
        }
    }
}

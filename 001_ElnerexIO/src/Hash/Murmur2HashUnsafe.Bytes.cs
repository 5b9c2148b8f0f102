/*
 * Pins the key array, hashes its bytes with the class's seed and returns the hash's bytes.
 */
using System;

namespace Elnerex.IO.Hash
{
	unsafe public partial class Murmur2HashUnsafe
	{
		public byte[] ComputeHash(byte[] key)
		{
			fixed(byte* ptr = key)
			{
				return BitConverter.GetBytes(Hash(ptr, key.Length, Murmur2Consts.Seed));
			}
		}
	} //end class definition
} //end namespace

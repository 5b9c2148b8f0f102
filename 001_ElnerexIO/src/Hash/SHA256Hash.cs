using System;
using System.Security.Cryptography;

namespace Elnerex.IO.Hash
{
	/// <summary>
	/// Wraps the SHA256 hash algorithm.
	/// </summary>
	public class SHA256Hash : IHashProvider, IDisposable
	{
		/// <summary>
		/// The wrapped hash provider.
		/// </summary>
		private SHA256 _hash;

		/// <summary>
		/// Initializes a new instance of the <see cref="Elnerex.IO.Hash.SHA256Hash">SHA256Hash</see> class.
		/// </summary>
		public SHA256Hash()
		{
			_hash = new SHA256Managed();
		}
		#region IHashProvider Members
		public byte[] ComputeHash(byte[] key)
		{
			return _hash.ComputeHash(key);
		}

		public byte[] ComputeHash(System.IO.Stream stream)
		{
			return _hash.ComputeHash(stream);
		}

		#endregion

		#region IDisposable Members

		public void Dispose()
		{
			_hash = null;
		}
		#endregion
		

	} //end class definition
} //end namespace

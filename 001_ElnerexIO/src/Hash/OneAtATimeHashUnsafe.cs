/*
 * Computes the same 32-bit a/b/c block hash as the array-index version, but through pointers.
 * Arrays are pinned with fixed, the accumulators are passed to Mix by address, and the result is
 * stored through a uint pointer. Public ComputeHash calls route to the private ComputeHash_
 * overloads, which take the stream or the pointer path and return the four bytes from
 * BitConverter.
 */
using System;

namespace Elnerex.IO.Hash
{
	/// <summary>
	/// A fairly simple hash algorithm.  Though not cryptographic, it performs quite well for a hash table.
	/// </summary>
	public class OneAtATimeHashUnsafe : Elnerex.IO.Hash.IHashProvider, IDisposable
	{
		private Elnerex.IO.Hash.StreamTreatment _treatment;
		private bool _32bits;
		
		public OneAtATimeHashUnsafe()
			:this(Elnerex.IO.Hash.StreamTreatment.Leave)
		{
		}
		
		public OneAtATimeHashUnsafe(bool do32bits)
			:this(Elnerex.IO.Hash.StreamTreatment.Leave, do32bits)
		{
		}
		
		public OneAtATimeHashUnsafe(Elnerex.IO.Hash.StreamTreatment treatment)
			:this(treatment, false)
		{
		}		
		
		public OneAtATimeHashUnsafe(Elnerex.IO.Hash.StreamTreatment treatment, bool do32bits)
		{
			_treatment = treatment;
			_32bits = do32bits;
		}

		#region IHashProvider Members

		public byte[] ComputeHash(byte[] key)
		{
			return ComputeHash_(key);
		}

		#endregion

		#region IHashProvider Members

		public byte[] ComputeHash(System.IO.Stream stream)
		{
			// Leave reads the stream directly, byte by byte. Any other treatment buffers the
			// remaining bytes into an array and takes the pointer path instead.
			switch(_treatment)
			{
				case StreamTreatment.Leave:
				{
					return ComputeHash_(stream);
				}
				default:
				{
					byte[] key = new byte[stream.Length-stream.Position];
					stream.Read(key, 0, key.Length);
					return ComputeHash_(key);
				}
			}
		}

		#endregion

		/// <summary>
		/// result is passed by address before it is assigned; C# counts it as assigned after &amp;,
		/// and Hash always stores through the pointer. For an empty key p is null, but with length
		/// 0 neither the block loop nor any case reads it.
		/// </summary>
		unsafe private byte[] ComputeHash_(byte[] key)
		{
			uint result;

			fixed(byte* p = key)
				Hash(p, (uint)key.Length, OneAtATimeConsts.InitVal, &result);
		
			return BitConverter.GetBytes(result);
		}

		unsafe private byte[] ComputeHash_(System.IO.Stream stream)
		{
			uint result;
			
			Hash(stream, (uint)(stream.Length - stream.Position), OneAtATimeConsts.InitVal, &result);
			
			return BitConverter.GetBytes(result);
		}

		/// <summary>
		/// Same nine steps as the ref-based Mix, working through pointers to the caller's locals a,
		/// b and c.
		/// </summary>
		private static unsafe void Mix(uint* a, uint* b, uint* c)
		{
			*a -= *b; *a -= *c;  *a ^= (*c>>13);
			*b -= *c; *b -= *a;  *b ^= (*a<<8);
			*c -= *a; *c -= *b;  *c ^= (*b>>13);
			*a -= *b; *a -= *c;  *a ^= (*c>>12);
			*b -= *c; *b -= *a;  *b ^= (*a<<16);
			*c -= *a; *c -= *b;  *c ^= (*b>>5);
			*a -= *b; *a -= *c;  *a ^= (*c>>3);
			*b -= *c; *b -= *a;  *b ^= (*a<<10);
			*c -= *a; *c -= *b;  *c ^= (*b>>15);
		}
		
		private static unsafe void Hash(System.IO.Stream stream, uint length, uint initval, uint* result)
		{
			uint a, b, c;
			uint len = length;
			
			a = b = OneAtATimeConsts.InitValAB;
			c = initval;
			
			while(len >= 12)
			{
				a += (uint)(stream.ReadByte() + (stream.ReadByte() << 8) + (stream.ReadByte() << 16) + (stream.ReadByte() << 24));
				b += (uint)(stream.ReadByte() + (stream.ReadByte() << 8) + (stream.ReadByte() << 16) + (stream.ReadByte() << 24));
				c += (uint)(stream.ReadByte() + (stream.ReadByte() << 8) + (stream.ReadByte() << 16) + (stream.ReadByte() << 24));
				Mix(&a, &b, &c);
				
				len -= 12;
			}
			
			c += length;
			
			byte[] ka = new byte[len];
			
			stream.Read(ka, 0, (int)len);
			
			// Pins the leftover buffer so k can index it. The fall-through cases put bytes 0–3
			// into a, 4–7 into b, and 8–10 into c starting at shift 8.
			fixed(byte* k = ka)
			{
				switch(len)
				{
					case 11: c+= ((uint)k[10]<<24);
						goto case 10;
					case 10: c+= ((uint)k[9]<<16);
						goto case 9;
					case 9 : c+= ((uint)k[8]<<8);
						goto case 8;
					case 8 : b += ((uint)k[7]<<24);
						goto case 7;
					case 7 : b += ((uint)k[6]<<16);
						goto case 6;
					case 6 : b += ((uint)k[5]<<8);
						goto case 5;
					case 5 : b += k[4];
						goto case 4;
					case 4 : a += ((uint)k[3]<<24);
						goto case 3;
					case 3 : a += ((uint)k[2]<<16);
						goto case 2;
					case 2 : a += ((uint)k[1]<<8);
						goto case 1;
					case 1 : a += k[0];
						break;
				}
			}
			
			Mix(&a, &b, &c);
			
			*result = c;
		}
		
		/// <summary>
		/// The caller must guarantee length readable bytes at key, and k advances 12 per block. For
		/// example, length 25 gives two blocks and len 1, then c += 25 and a += k[0].
		/// </summary>
		private static unsafe void Hash(byte* key, uint length, uint initval, uint* result)
		{
			uint a, b, c, len;
			byte* k = key;

			len = length;
			a = b = OneAtATimeConsts.InitValAB;
			c = initval;
			
			while(len >= 12)
			{
				a += k[0] + (((uint)k[1])<<8) + (((uint)k[2])<<16) + (((uint)k[3])<<24);
				b += k[4] + (((uint)k[5])<<8) + (((uint)k[6])<<16) + (((uint)k[7])<<24);
				c += k[8] + (((uint)k[9])<<8) + (((uint)k[10])<<16) + (((uint)k[11])<<24);
				Mix(&a, &b, &c);
				
				k += 12;
				len -= 12;
			}
			
			c += length;
			
			switch(len)
			{
				case 11: c+= ((uint)k[10]<<24);
					goto case 10;
				case 10: c+= ((uint)k[9]<<16);
					goto case 9;
				case 9 : c+= ((uint)k[8]<<8);
					goto case 8;
				case 8 : b += ((uint)k[7]<<24);
					goto case 7;
				case 7 : b += ((uint)k[6]<<16);
					goto case 6;
				case 6 : b += ((uint)k[5]<<8);
					goto case 5;
				case 5 : b += k[4];
					goto case 4;
				case 4 : a += ((uint)k[3]<<24);
					goto case 3;
				case 3 : a += ((uint)k[2]<<16);
					goto case 2;
				case 2 : a += ((uint)k[1]<<8);
					goto case 1;
				case 1 : a += k[0];
					break;
			}
			
			Mix(&a, &b, &c);			
			
			*result = c;
		}

		#region IDisposable Members

		public void Dispose()
		{
		}

		#endregion
	}
}

/*
 * Hashes a byte array, or the rest of a seekable stream, into a 32-bit value returned as four
 * bytes. Input is taken in 12-byte blocks, and each block is split into three little-endian words
 * that are added to a, b and c before Mix scrambles them. The total length and the 0–11 leftover
 * bytes are added before one last Mix, and c is the result. Both Hash overloads run the same
 * steps.
 */
using System;

namespace Elnerex.IO.Hash
{
	/// <summary>
	/// A fairly simple hash algorithm.  Though not cryptographic, it performs quite well for a hash table.
	/// </summary>
	public class OneAtATimeHash : Elnerex.IO.Hash.IHashProvider, IDisposable
	{
		private Elnerex.IO.Hash.StreamTreatment _treatment;
		
		public OneAtATimeHash()
			:this(Elnerex.IO.Hash.StreamTreatment.Leave)
		{
		}
		
		public OneAtATimeHash(Elnerex.IO.Hash.StreamTreatment treatment)
		{
			_treatment = treatment;
		}
		
		#region IHashProvider Members
		public byte[] ComputeHash(byte[] key)
		{
			uint result=0;
			Hash(key, (uint)key.Length, OneAtATimeConsts.InitVal, ref result);
			return BitConverter.GetBytes(result);
		}
		#endregion
		
		/// <summary>
		/// Nine subtract-and-xor steps, each updating one word from the other two, so every input
		/// bit spreads through a, b and c. The uint arithmetic wraps silently in the default
		/// unchecked context.
		/// </summary>
		private static void Mix(ref uint a, ref uint b, ref uint c)
		{
			a -= b; a -= c;  a ^= (c>>13);
			b -= c; b -= a;  b ^= (a<<8);
			c -= a; c -= b;  c ^= (b>>13);
			a -= b; a -= c;  a ^= (c>>12);
			b -= c; b -= a;  b ^= (a<<16);
			c -= a; c -= b;  c ^= (b>>5);
			a -= b; a -= c;  a ^= (c>>3);
			b -= c; b -= a;  b ^= (a<<10);
			c -= a; c -= b;  c ^= (b>>15);
		}
		
		private static void Hash(System.IO.Stream stream, uint length, uint initval, ref uint result)
		{
			uint a, b, c;
			uint len = length;
			
			a = b = OneAtATimeConsts.InitValAB;
			c = initval;
			
			while(len >= 12)
			{
				// C# evaluates operands left to right, so the four ReadByte calls take the bytes
				// in order and build a little-endian word. A top byte of 128 or more makes the int
				// sum negative, but the unchecked cast keeps the same bits.
				a += (uint)(stream.ReadByte() + (stream.ReadByte() << 8) + (stream.ReadByte() << 16) + (stream.ReadByte() << 24));
				b += (uint)(stream.ReadByte() + (stream.ReadByte() << 8) + (stream.ReadByte() << 16) + (stream.ReadByte() << 24));
				c += (uint)(stream.ReadByte() + (stream.ReadByte() << 8) + (stream.ReadByte() << 16) + (stream.ReadByte() << 24));
				Mix(ref a, ref b, ref c);
				
				len -= 12;
			}
			
			// The full length is added here, not the leftover count. For example, 13 bytes give
			// one block and len 1, then c += 13 and only a receives ka[0].
			c += length;
			
			byte[] ka = new byte[len];
			
			stream.Read(ka, 0, (int)len);
			
			// Each case falls through to the lower ones, so bytes 0–3 go into a, bytes 4–7 into b,
			// and bytes 8–10 into c with shifts starting at 8.
			switch(len)
			{
				case 11: c+= ((uint)ka[10]<<24);
					goto case 10;
				case 10: c+= ((uint)ka[9]<<16);
					goto case 9;
				case 9 : c+= ((uint)ka[8]<<8);
					goto case 8;
				case 8 : b += ((uint)ka[7]<<24);
					goto case 7;
				case 7 : b += ((uint)ka[6]<<16);
					goto case 6;
				case 6 : b += ((uint)ka[5]<<8);
					goto case 5;
				case 5 : b += ka[4];
					goto case 4;
				case 4 : a += ((uint)ka[3]<<24);
					goto case 3;
				case 3 : a += ((uint)ka[2]<<16);
					goto case 2;
				case 2 : a += ((uint)ka[1]<<8);
					goto case 1;
				case 1 : a += ka[0];
					break;
			}
			
			Mix(ref a, ref b, ref c);
			result = c;
		}
		
		/// <summary>
		/// length must not exceed k.Length. currentIndex moves 12 per block, so the tail switch
		/// indexes relative to where the last full block ended.
		/// </summary>
		private static void Hash(byte[] k, uint length, uint initval, ref uint result)
		{
			uint a,b,c,len;
			int  currentIndex=0;
			
			len = length;
			a = b = OneAtATimeConsts.InitValAB;
			c = initval;
			
			while(len >= 12)
			{
				a += (uint)k[currentIndex+0] + (((uint)k[currentIndex+1])<<8) + (((uint)k[currentIndex+2])<<16) + (((uint)k[currentIndex+3])<<24);
				b += (uint)k[currentIndex+4] + (((uint)k[currentIndex+5])<<8) + (((uint)k[currentIndex+6])<<16) + (((uint)k[currentIndex+7])<<24);
				c += (uint)k[currentIndex+8] + (((uint)k[currentIndex+9])<<8) + (((uint)k[currentIndex+10])<<16) + (((uint)k[currentIndex+11])<<24);
				Mix(ref a, ref b, ref c);
				
				currentIndex += 12;
				len -= 12;
			}
			
			c += length;
			
			switch(len)
			{
				case 11: c+= ((uint)k[currentIndex+10]<<24);
					goto case 10;
				case 10: c+= ((uint)k[currentIndex+9]<<16);
					goto case 9;
				case 9 : c+= ((uint)k[currentIndex+8]<<8);
					goto case 8;
				case 8 : b += ((uint)k[currentIndex+7]<<24);
					goto case 7;
				case 7 : b += ((uint)k[currentIndex+6]<<16);
					goto case 6;
				case 6 : b += ((uint)k[currentIndex+5]<<8);
					goto case 5;
				case 5 : b += k[currentIndex+4];
					goto case 4;
				case 4 : a += ((uint)k[currentIndex+3]<<24);
					goto case 3;
				case 3 : a += ((uint)k[currentIndex+2]<<16);
					goto case 2;
				case 2 : a += ((uint)k[currentIndex+1]<<8);
					goto case 1;
				case 1 : a += k[currentIndex+0];
					break;
			}
			
			Mix(ref a, ref b, ref c);			
			result = c;
		}
		
		#region IHashProvider Members

		public byte[] ComputeHash(System.IO.Stream stream)
		{
			switch(_treatment)
			{
				case StreamTreatment.Leave:
				{
					uint result = 0;
					Hash(stream, (uint)(stream.Length - stream.Position), OneAtATimeConsts.InitVal, ref result);
					return BitConverter.GetBytes(result);
				}
				default:
				{
					byte[] key = new byte[stream.Length-stream.Position];
					stream.Read(key, 0, key.Length);
					return ComputeHash(key);
				}
			}
		}

		#endregion

		#region IDisposable Members

		public void Dispose()
		{
		}

		#endregion
	}
}

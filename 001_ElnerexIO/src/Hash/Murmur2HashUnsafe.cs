/*
 * Computes a Murmur2-style 64-bit hash over bytes from a stream or a raw pointer and returns it as
 * the eight bytes given by BitConverter. Both paths start from Murmur2Consts.Seed xor the length.
 * Each little-endian 4-byte block is folded in with multiply, shift-xor and multiply steps, then
 * up to three tail bytes are mixed in. The value is finished with two shift-xor steps around a
 * multiply.
 */
using System;

namespace Elnerex.IO.Hash
{
	unsafe public partial class Murmur2HashUnsafe: IDisposable , IHashProvider
	{
		private Elnerex.IO.Hash.StreamTreatment _treatment;
		private bool _do32Bits;
		
		public Murmur2HashUnsafe()
			:this(Elnerex.IO.Hash.StreamTreatment.Leave, false)
		{
		}
		
		public Murmur2HashUnsafe(Elnerex.IO.Hash.StreamTreatment treatment)
			:this(treatment, false)
		{
		}
		
		public Murmur2HashUnsafe(bool do32Bits)
			:this(StreamTreatment.Leave)
		{
			_do32Bits = do32Bits;
		}
		
		public Murmur2HashUnsafe(Elnerex.IO.Hash.StreamTreatment treatment, bool do32Bits)
		{
			_treatment = treatment;
			_do32Bits = do32Bits;
		}

		#region IHashProvider Members

		public byte[] ComputeHash(System.IO.Stream stream)
		{
			// Leave hashes straight from the stream, while any other treatment copies the
			// remaining bytes into an array and hands it to the byte-array overload. Both read
			// Length and Position, so the stream has to be seekable.
			switch(_treatment)
			{
				case StreamTreatment.Leave:
				{
					ulong result = Hash(stream, (int)(stream.Length-stream.Position), Murmur2Consts.Seed);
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

		/// <summary>
		/// Only length bytes are consumed, counted from the current position. For example, length 7
		/// gives one 4-byte block and a 3-byte tail, which is read into remaining.
		/// </summary>
		ulong Hash(System.IO.Stream stream,int length,uint seed) 
		{
			uint m = Murmur2Consts.InitValM;
			int r = Murmur2Consts.InitValR;
			uint length_ = (uint)length;
			ulong h = seed ^ length_;
			ulong k;
			
			while(length_ >= 4) 
			{
				k  = (ulong)stream.ReadByte();
				k |= ((uint)(stream.ReadByte() << 8));
				k |= ((uint)(stream.ReadByte() << 16));
				k |= (uint)(stream.ReadByte() << 24);
		
				k *= m; 
				k ^= k >> r; 
				k *= m;
		
				h *= m; 
				h ^= k;

				length_ -= 4;
			}

		    // Handle the last few bytes of the input array

			byte[] remaining = new byte[length_];
			stream.Read(remaining, 0, (int)length_);
			
			// Pins the tail array so it can be read through a pointer. When length_ is 0 the
			// pinned pointer is null, but no case matches, so it is never read.
			fixed(byte* key = remaining)
			{
				switch(length_) 
				{
				    case 3: h ^= (uint)(key[2] << 16);
				    	goto case 2;
				    case 2: h ^= (uint)(key[1] << 8);
				    	goto case 1;
				    case 1: h ^= key[0];
				        	h *= m;
				    	break;
				};
			}

		    // Do a few final mixes of the hash to ensure the last few
		    // bytes are well-incorporated.

		  h ^= h >> 13;
		  h *= m;
		  h ^= h >> 15;

		  return h;
			
		} 
		
		#endregion

		/// <summary>
		/// The caller must keep length readable bytes at key for the whole call; data moves forward
		/// four bytes per block, so the tail cases read relative to it.
		/// </summary>
		unsafe ulong Hash(void* key, int length, uint seed) 
		{
			uint m = Murmur2Consts.InitValM;
			int r = Murmur2Consts.InitValR;
			uint length_ = (uint)length;
			ulong h = seed ^ length_;

			byte* data = (byte*)key;
			ulong k;

			while(length_ >= 4) 
			{
				k  = *data;
				k |= (((uint)*(data+1)) << 8);
				k |= (((uint)*(data+2)) << 16);
				k |= (((uint)*(data+3)) << 24);

				k *= m; 
				k ^= k >> r; 
				k *= m;

				h *= m; 
				h ^= k;

				data += 4;
				length_ -= 4;
			}

			// Handle the last few bytes of the input array

			switch(length_) 
			{
				case 3: h ^= (uint)((*(data+2)) << 16);
					goto case 2;
				case 2: h ^= (uint)((*(data+1)) << 8);
					goto case 1;
				case 1: h ^= *data;
					h *= m;
					break;
			};

			// Do a few final mixes of the hash to ensure the last few
			// bytes are well-incorporated.
			h ^= h >> 13;
			h *= m;
			h ^= h >> 15;

			return h;
		} 

		
		#region IDisposable Members

		public void Dispose()
		{
		}
		#endregion
	} //end class definition
} //end namespace

using System;

namespace Elnerex.IO.Hash
{
	/// <summary>
	/// Implementation of the Murmur2 non-cryptographic hash algorithm.
	/// </summary>
	public class Murmur2Hash : IHashProvider, IDisposable
	{
		private Elnerex.IO.Hash.StreamTreatment _treatment;

		public Murmur2Hash()
			:this(StreamTreatment.Leave)
		{
		}
		
		public Murmur2Hash(StreamTreatment treatment)
		{
			_treatment = treatment;
		}
		
		#region IHashProvider Members

		public byte[] ComputeHash(byte[] key)
		{
			ulong result = this.Hash(key, key.Length, Murmur2Consts.Seed);
			
			return BitConverter.GetBytes(result);
		}

		public byte[] ComputeHash(System.IO.Stream stream)
		{
			switch(_treatment)
			{
				case StreamTreatment.Leave:
				{
					ulong result = this.Hash(stream, (int)(stream.Length-stream.Position), Murmur2Consts.Seed);
					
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

		ulong Hash(byte[] key,int length,uint seed) 
		{
			uint m = Murmur2Consts.InitValM;
			uint size=(uint)length;
			ulong h = seed ^ size;
			
			uint currentIndex = 0;
			
			ulong k;
			
			while(size >= 4) 
			{
				k   = (uint)key[currentIndex];
		      	k  |= ((uint)key[currentIndex+1] << 8);
		      	k  |= ((uint)key[currentIndex+2] << 16);
		      	k  |= ((uint)key[currentIndex+3] << 24);

		      	k   *= m;
		      	k   ^= k >> Murmur2Consts.InitValR;
		      	k   *= m;

		      	h   *= m;
		      	h   ^= k;

				currentIndex += 4;
				size -= 4;
			}

		  // Handle the last few bytes of the input array
		  
		  switch(size) 
		 {
		      case 3: h ^= ((uint)key[currentIndex+2] << 16);
		      	goto case 2;
		      case 2: h ^= (uint)(key[currentIndex+1] << 8);
		      	goto case 1;
		      case 1: h ^= key[currentIndex];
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
		
		ulong Hash(System.IO.Stream stream,int length,uint seed) 
		{
			uint m = Murmur2Consts.InitValM;
			uint size=(uint)length;
			ulong h = seed ^ size;

			ulong k;
			
			while(size >= 4) 
			{
				k  = (ulong)stream.ReadByte();
		      	k |= ((uint)(stream.ReadByte() << 8));
		      	k |= ((uint)(stream.ReadByte() << 16));
		      	k |= ((uint)(stream.ReadByte() << 24));
		
		      	k   *= m;
		      	k   ^= k >> Murmur2Consts.InitValR;
		      	k   *= m;
		
		      	h   *= m;
		      	h   ^= k;

				size -= 4;
			}

		  // Handle the last few bytes of the input array
		  
			byte[] remaining = new byte[size];
			stream.Read(remaining, 0, (int)size);
			
		  switch(size) 
		 {
		      case 3: h ^= (uint)(remaining[2] << 16);
		      	goto case 2;
		      case 2: h ^= (uint)(remaining[1] << 8);
		      	goto case 1;
		      case 1: h ^= remaining[0];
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
		
		#endregion

		#region IDisposable Members

		public void Dispose()
		{
		}
		#endregion

	} //end class definition
} //end namespace

/*
 * Seed, multiplier and shift constants shared by both Murmur2 implementations.
 */
namespace Elnerex.IO.Hash
{
    struct Murmur2Consts
    {
        public const uint Seed = 0xEAEF2E0B;
        public const uint InitValM = 0x5bd1e995;
        public const int InitValR = 24;
    }
    
}

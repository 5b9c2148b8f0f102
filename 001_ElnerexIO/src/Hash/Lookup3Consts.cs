/*
 * Seed constants that both Lookup3 implementations add into their starting a, b and c.
 */
namespace Elnerex.IO.Hash
{
    struct Lookup3Consts
    {
        public const uint InitValC = 0xBABADABA;
        public const uint InitValB = 0xEAEF2E0B;
        public const uint InitValABC = 0xdeadbeef;
    }
}

/*
 * Starting values for the One-At-A-Time accumulator and its second running sum.
 */
namespace Elnerex.IO.Hash
{
    struct OneAtATimeConsts
    {
        public const uint InitVal = 0xDEADBEEF;
        public const uint InitValAB = 0x9E3779B9;
    }
}

/*
 * Combinable export option bits; each value is a distinct power of two, so options OR together.
 */
using System;

namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// Bit-mapped export options.
    /// </summary>
    [Flags]
    internal enum LockableOptions : int
    {
        None            = 0,
        Header          = 1,
        TaskInfo        = 2,
        FloatingTopics  = 4,
    }
}

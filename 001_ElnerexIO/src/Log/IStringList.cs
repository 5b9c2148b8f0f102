using System.Runtime.InteropServices;
using System;

namespace Elnerex.IO.Log
{
    /// <summary>
    /// A COM interface for a string sequence.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("6419A6EE-E724-4501-B701-AD53791F3CCB")]
    public interface IStringList
    {
        /// <summary>
        /// Gets the string count.
        /// </summary>
        /// <returns>strings count</returns>
        int GetCount();

        /// <summary>
        /// Gets the element at index.
        /// </summary>
        /// <param name="index">Index of string.</param>
        /// <returns></returns>
        string GetAt(int index);

        /// <summary>
        /// Adds the string.
        /// </summary>
        /// <param name="str">Element string sequence to add to.</param>
        void Add(String str);

        /// <summary>
        /// Returns standard string array.
        /// </summary>
        string[] GetArray();
    }
}

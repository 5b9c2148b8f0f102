using System;

using Elnerex.IO.Hash;

namespace Elnerex.Denali.X5Support {

    internal static class HashUtilityExtensions {

        /// <summary>
        /// Calculates the Base64 SHA-256 hash of the data.
        /// </summary>
        public static string CalculateHash(this byte[] data) {
            using (SHA256Hash hash = new SHA256Hash()) {
                return Convert.ToBase64String(hash.ComputeHash(data));
            }
        }

    }
}

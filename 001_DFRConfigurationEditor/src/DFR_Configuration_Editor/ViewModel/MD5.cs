/*
 * Returns the MD5 digest of a string's ASCII bytes as uppercase hexadecimal.
 */
using System.Linq;
using System.Security.Cryptography;
using System.Text;

namespace DFR_Configuration_Editor.ViewModel {
    public static class MD5 {

        public static string Hash(string source) {
            var data = Encoding.ASCII.GetBytes(source);
            var hashedBytes = new MD5CryptoServiceProvider().ComputeHash(data);

            // The 16 digest bytes give 32 characters, two per byte.
            StringBuilder result = new StringBuilder(2 * hashedBytes.Length);
            foreach (byte b in hashedBytes)
                result.Append(b.ToString("X2"));
            return result.ToString();
        }

    }
}

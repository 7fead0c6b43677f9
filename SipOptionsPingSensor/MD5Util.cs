using System.Security.Cryptography;
using System.Text;
namespace SipOptionsPingSensor
{
    class MD5Util
    {
        /// <summary>
        /// Returns the MD5 of the ASCII bytes of the value as 32 lowercase hex characters, the form
        /// digest authentication expects. Non-ASCII characters become '?' before hashing.
        /// </summary>
        public static string getMd5Hash(string value)
        {
            MD5 md5Hash = new MD5CryptoServiceProvider();

            // convert string to bytes
            byte[] data = md5Hash.ComputeHash(Encoding.ASCII.GetBytes(value));

            // create stringbuilder to convert everyting to string (use string formatter for ints and hex)
            StringBuilder sb = new StringBuilder();
            foreach (byte b in data)
            {
                sb.Append(b.ToString("x2"));
            }

            return sb.ToString();
        }
    }
}

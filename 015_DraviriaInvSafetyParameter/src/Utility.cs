using System;
using System.Globalization;
using System.Security.Cryptography;
using System.Text;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// CRC, password form, value scaling and the text helpers of the definitions and CSV files.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public static class Utility
    {
        /// <summary>Delimiter of the parameter CSV file.</summary>
        public const string CsvDelimiter = ",";

        private static readonly uint[] CrcTable = MakeCrcTable();

        private static uint[] MakeCrcTable()
        {
            uint[] table = new uint[256];
            for (uint n = 0; n < 256; n++)
            {
                uint c = n;
                for (int k = 0; k < 8; k++)
                {
                    c = ((c & 1) != 0) ? (0xEDB88320 ^ (c >> 1)) : (c >> 1);
                }
                table[n] = c;
            }
            return table;
        }

        /// <summary>
        /// CRC-32 (polynomial 04C11DB7 reflected, initial value and final XOR FFFFFFFF).
        /// </summary>
        public static UInt32 CaclCRC(byte[] data)
        {
            uint crc = 0xFFFFFFFF;
            foreach (byte b in data)
            {
                crc = CrcTable[(crc ^ b) & 0xFF] ^ (crc >> 8);
            }
            return crc ^ 0xFFFFFFFF;
        }

        /// <summary>
        /// The form in which the account file keeps a password: the text encrypted with AES-128
        /// under a key and IV taken from its own SHA-256, in Base64. The same text always gives
        /// the same form, and the form does not give the text back.
        /// </summary>
        public static string ToAES128Base64(string text)
        {
            byte[] plain = Encoding.UTF8.GetBytes(text);
            byte[] digest;
            using (SHA256 sha = SHA256.Create())
            {
                digest = sha.ComputeHash(plain);
            }
            using (Aes aes = Aes.Create())
            {
                aes.KeySize = 128;
                aes.Mode = CipherMode.CBC;
                aes.Padding = PaddingMode.PKCS7;
                byte[] key = new byte[16];
                byte[] iv = new byte[16];
                Buffer.BlockCopy(digest, 0, key, 0, 16);
                Buffer.BlockCopy(digest, 16, iv, 0, 16);
                using (ICryptoTransform encryptor = aes.CreateEncryptor(key, iv))
                {
                    return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length));
                }
            }
        }

        /// <summary>Raw value to display value: Scale is the number of decimal places.</summary>
        public static decimal ScaleValue(long value, int scale)
        {
            decimal ret = value;
            for (int i = 0; i < scale; i++)
            {
                ret /= 10;
            }
            return ret;
        }

        /// <summary>Display value to raw value, rounded to the nearest raw unit.</summary>
        public static long UnscaleValue(decimal value, int scale)
        {
            for (int i = 0; i < scale; i++)
            {
                value *= 10;
            }
            return (long)Math.Round(value, MidpointRounding.AwayFromZero);
        }

        /// <summary>The value with Scale decimal places.</summary>
        public static string FormatValue(decimal value, int scale)
        {
            return value.ToString("F" + scale);
        }

        public static string FormatLongInvaliant(long value)
        {
            return value.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>Puts text in double quotes, doubling the quotes inside: a"b -> "a""b".</summary>
        public static string Quotize(string text)
        {
            return "\"" + text.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>Undoes Quotize; text that is not quoted is returned as it is.</summary>
        public static string Dequotize(string text)
        {
            if (text.Length >= 2 && text.StartsWith("\"") && text.EndsWith("\""))
            {
                return text.Substring(1, text.Length - 2).Replace("\"\"", "\"");
            }
            return text;
        }

        /// <summary>Splits a definitions file line "Tag=Value" at its first '='.</summary>
        public static bool GetTagAndValue(string line, out string tag, out string value)
        {
            int pos = line.IndexOf('=');
            if (pos <= 0)
            {
                tag = null;
                value = null;
                return false;
            }
            tag = line.Substring(0, pos).Trim();
            value = line.Substring(pos + 1).Trim();
            return true;
        }
    }
}

/*
 * Gathers stateless helpers for the licensing code: DES string encryption returning Base64, an
 * uppercase hexadecimal SHA-1 digest, lookup of the entry assembly's version info, and an
 * operating-system check. LicensingManager uses CreateSHAHash to build and check license file
 * fields and machine codes, and GetVersionInfo to name the license folder. The exact hash text
 * must stay stable, because it is compared against values already written to license files.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;

namespace CommonLicensing.Lib
{
    public static class CommonHelpers
    {
        /// <summary>
        /// Default key for the one-argument Encrypt; only its first 8 characters become the DES
        /// key.
        /// </summary>
        const string DEF_ENC_LEY = "{ENCRYPTION-KEY-PLACEHOLDER}";

        public static string Encrypt(string strText)
        {
            return Encrypt(strText, DEF_ENC_LEY);
        }

        /// <summary>
        /// Encrypts the UTF-8 bytes of strText with DES, using the first 8 characters of strEncrKey
        /// as the key and arrKey as the IV, and returns Base64. Null or empty text gives an empty
        /// string. If anything throws, such as a key shorter than 8 characters or one whose UTF-8
        /// form is not 8 bytes, the method returns the exception's message instead of ciphertext.
        /// </summary>
        public static string Encrypt(string strText, string strEncrKey)
        {
            byte[] arrKey = { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };
            try
            {
                if (string.IsNullOrEmpty(strText)) { return ""; }
                byte[] byKey = System.Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8));
                byte[] inputByteArray = System.Text.Encoding.UTF8.GetBytes(strText);
                DESCryptoServiceProvider des = new DESCryptoServiceProvider();
                MemoryStream ms = new MemoryStream();
                CryptoStream cs = new CryptoStream(ms, des.CreateEncryptor(byKey, arrKey), CryptoStreamMode.Write);
                cs.Write(inputByteArray, 0, inputByteArray.Length);
                // FlushFinalBlock writes the padded last block; reading ms before it would lose
                // the end of the ciphertext.
                cs.FlushFinalBlock();
                return Convert.ToBase64String(ms.ToArray());
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// Hashes the ASCII bytes of strKey with SHA-1 and returns the digest as uppercase hex;
        /// null is treated as an empty string.
        /// </summary>
        public static string CreateSHAHash(string strKey)
        {
            if (string.IsNullOrEmpty(strKey))
                strKey = "";
            // The buffer is one byte longer than the text, so a trailing zero byte is hashed too;
            // changing this would change every hash already stored in license files.
            byte[] arrBytes = new byte[strKey.Length + 1];
            System.Text.ASCIIEncoding encoding = new System.Text.ASCIIEncoding();
            int i = 0;
            encoding.GetBytes(strKey, i, strKey.Length, arrBytes, i);
            System.Security.Cryptography.SHA1CryptoServiceProvider sha = new System.Security.Cryptography.SHA1CryptoServiceProvider();
            byte[] arrRet = sha.ComputeHash(arrBytes);
            StringBuilder sb = new StringBuilder();
            for (i = 0; i <= arrRet.Length - 1; i++)
            {
                // Format "x" adds no leading zero, so byte 0x0A becomes "A", not "0A", and the
                // result can be shorter than 40 characters; comparisons hold as long as both sides
                // come from this method.
                sb.Append(arrRet[i].ToString("x").ToUpper());
            }
            return sb.ToString();
        }

        /// <summary>
        /// Returns the file version info of the process's entry assembly, or null when
        /// GetEntryAssembly returns null.
        /// </summary>
        public static FileVersionInfo GetVersionInfo()
        {
            System.Diagnostics.FileVersionInfo functionReturnValue = null;
            System.Reflection.Assembly oEntryAssembly = null;
            oEntryAssembly = Assembly.GetEntryAssembly();
            if (oEntryAssembly != null)
                functionReturnValue = System.Diagnostics.FileVersionInfo.GetVersionInfo(oEntryAssembly.Location);
            return functionReturnValue;
        }

        /// <summary>
        /// True when the OS version string contains "unix" in any letter case.
        /// </summary>
        public static bool IsLinux => Environment.OSVersion.VersionString.ToLower().Contains("unix");

    }
}

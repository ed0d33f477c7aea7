using System;
using System.Security.Cryptography;
using System.Text;

namespace Melvevan.Libraries.VelviTia.Encryption
{
    /// <summary>
    /// This class is used to encrypt passwords for web based methods
    /// </summary>
    public class GPTSecurity
    {
        //Declare the byte array
        private static readonly byte[] _lbtVector = { 0xF0, 3, 0x2D, 0x1D, 0, 0x4C, 0xAD, 0x3B };

        /// <summary>
        /// used to decrypt string
        /// </summary>
        /// <param name="sQueryString"></param>
        /// <param name="sKey"></param>
        /// <returns></returns>
        public static string Decrypt(string sQueryString, string sKey)
        {
            //Pass the string
            string sDecryptedString;
            //Create the instance of CSPs
            TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider();
            MD5CryptoServiceProvider hashmd5 = new MD5CryptoServiceProvider();
            
            try
            {
                if (sQueryString != "")
                {
                    //converts this base64 encoded string into its equivalent string array
                    var byteInput = Convert.FromBase64String(sQueryString);
 
                    //Perform hash
                    des.Key = hashmd5.ComputeHash(Encoding.ASCII.GetBytes(sKey));
                    des.IV = _lbtVector;
                    //Obtain the cryptographic transformation
                    var cTransformation =des.CreateDecryptor();
                    var sDecrypt = cTransformation.TransformFinalBlock(byteInput, 0, byteInput.Length);

                    //Save the result
                    sDecryptedString = Encoding.ASCII.GetString(sDecrypt);
                }
                else
                {
                    sDecryptedString = "";
                }
            }
            catch
            {
                sDecryptedString = sQueryString;
            }
            finally
            {
                //Clear the algorithms
                des.Clear();
                hashmd5.Clear();
                des = null;
                hashmd5 = null;
            }             
            //Return
            return sDecryptedString;   
        }

        /// <summary>
        /// This static method will encrypt a string into a encrypted format
        /// </summary>
        /// <param name="sInputVal">Value to encrypt</param>
        /// <param name="sKey">Key used to encrypt and decrypt the sInputVal.  Encrypting and decrypting must use the same sKey.  The sKey can be anything you want it to
        ///                  be.  It is recommended that a Computer Serial Number be used to ensure that a System can only unencrypt its
        ///                  own encrypted strings......</param>
        /// <returns>Encrypted value of the sInputVal as a string......</returns>
        public static string Encrypt(string sInputVal, string sKey)
        {
            //Create the instance of CSPs
            TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider();
            MD5CryptoServiceProvider hashmd5 = new MD5CryptoServiceProvider();
            
            try
            {
                if (sInputVal != "")
                {
                    //Convert the input string into a byte array stream
                    byte[] lbtInput = Encoding.ASCII.GetBytes(sInputVal);
 
                    //Perform hash
                    des.Key = hashmd5.ComputeHash(Encoding.ASCII.GetBytes(sKey));

                    des.IV = _lbtVector;
                    //Obtain the cryptographic transformation
                    var cTransformation = des.CreateEncryptor();
                    var lbtEncryptedResult = cTransformation.TransformFinalBlock(lbtInput, 0, lbtInput.Length);

                    //Save the result
                    sInputVal = Convert.ToBase64String(lbtEncryptedResult);

                    //Return
                    return sInputVal;
                }

                return "";
                 
            }
            finally
            {
                //Clear the algorithms
                des.Clear();
                hashmd5.Clear();
                des = null;
                hashmd5 = null;
            }    
              
        }

        public static string EncryptPassword(string pass)
        {
            var str1 = new UTF8Encoding();
            var str2 = new MD5CryptoServiceProvider();

            return Convert.ToBase64String(str2.ComputeHash(str1.GetBytes(pass)));
        }

        /// <summary>
        /// Used to create a proper SHA1Hash of the input
        /// This hash is only supported with .Net 4 and above...
        /// </summary>
        /// <param name="input">Input string</param>
        /// <returns>Hash string</returns>
        public static string SecureHash(string input)
        {
            using (var hash = new SHA1Managed())
            {
                var data = hash.ComputeHash(Encoding.UTF8.GetBytes(input));
                var hex = new StringBuilder(data.Length * 2);
                foreach (var b in data)
                {
                    hex.Append(b.ToString("X2"));
                }

                return hex.ToString();
            }
        }
    }
}

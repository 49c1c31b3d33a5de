/*
 * Encrypts and decrypts strings with DES, using a key and IV taken from the CNCryptInitVector and
 * CNCryptEncryptKey app settings or passed to the constructor. Each call turns the strings into
 * UTF-16 bytes, cuts the key to 8 bytes, and rebuilds the key, IV and streams in instance fields,
 * so calls on one instance share that state. Encrypt appends a marker before encrypting and
 * returns Base64 text. Decrypt expects Base64 text and keeps what comes before the last marker.
 */
using System;
using System.Text;
using System.Configuration;
using System.Security.Cryptography;
using System.IO;
using System.Security.Principal;

namespace MELLETIA.Security.Cryptography
{
    /// <summary>
    /// A wrapper for CryptoStream to encrypt and decrypt a value.
    /// </summary>
    public sealed class Obfuscator
    {
        /// <summary>
        /// These initializers run for every instance, including ones built with the two-argument
        /// constructor. A missing setting gives null.
        /// </summary>
        private readonly string initVectorString = ConfigurationSettings.AppSettings["CNCryptInitVector"];
        private readonly string encryptKeyString = ConfigurationSettings.AppSettings["CNCryptEncryptKey"];

        private MemoryStream _memStream;
        private CryptoStream _cryptoStream;
        private DESCryptoServiceProvider _cryptoService = new DESCryptoServiceProvider();
        private byte[] _initVector;
        private byte[] _encryptKey;
        private string _initVectorString;
        private string _encryptKeyString;

        #region Constructors
        /// <summary>
        /// Default constructor
        /// </summary>
        public Obfuscator()
        {
            _initVectorString = initVectorString;
            _encryptKeyString = encryptKeyString;
        }
        /// <summary>
        /// Override constructor.
        /// </summary>
        /// <param name="Vector"></param>
        /// <param name="Key"></param>
        public Obfuscator(string Vector, string Key)
        {
            _initVectorString = Vector;
            _encryptKeyString = Key;
        }
        #endregion

        #region Methods
        /// <summary>
        /// An encryption routine to hide a value.
        /// </summary>
        /// <param name="ValueToHide"></param>
        /// <returns>An encrypted result.</returns>
        public string Encrypt(string ValueToHide)
        {
            // Empty input returns empty output and reads no key or IV. Null input is not caught
            // here, so the marker alone gets encrypted.
            if (ValueToHide == "") return "";
            try
            {
                // The marker is appended before encryption. Decrypt cuts at this marker, which
                // lets it remove the trailing zero bytes that the zero padding adds.
                ValueToHide += "[~eos~]";
                byte[] byteArray = ConvertStringToByteArray(ValueToHide);

                // Zero padding fills the plaintext out to the 8-byte DES block. For example, "ab"
                // plus the marker is 9 UTF-16 characters, which is 18 bytes, padded to 24 bytes
                // and then 32 Base64 characters.
                _cryptoService.Padding = PaddingMode.Zeros;
                _encryptKey = GetLegalLengthKey(ConvertStringToByteArray(_encryptKeyString));
                // DES needs an 8-byte IV, so the IV string must be exactly 4 characters. Any other
                // length makes the IV setter throw.
                _initVector = ConvertStringToByteArray(_initVectorString);
                _cryptoService.IV = _initVector;
                _cryptoService.Key = _encryptKey;

                _memStream = new MemoryStream();
                _cryptoStream = new CryptoStream(_memStream, _cryptoService.CreateEncryptor(_encryptKey, _initVector), CryptoStreamMode.Write);

                _cryptoStream.Write(byteArray, 0, byteArray.Length);
                _cryptoStream.FlushFinalBlock();

                _memStream.Position = 0;
                string result = Encoding.Unicode.GetString(_memStream.ToArray());
                result = Convert.ToBase64String(_memStream.ToArray());

                return result;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// A decryption routine to unhide a value.
        /// </summary>
        /// <param name="HiddenValue"></param>
        /// <returns>An decrypted result.</returns>
        public string Decrypt(string HiddenValue)
        {
            if (HiddenValue == "") return "";
            try
            {
                // A null argument reaches this line and throws, and text that is not valid Base64
                // throws a FormatException.
                byte[] byteArray = Convert.FromBase64String(HiddenValue);

                _cryptoService.Padding = PaddingMode.Zeros;
                _encryptKey = GetLegalLengthKey(ConvertStringToByteArray(_encryptKeyString));
                _initVector = ConvertStringToByteArray(_initVectorString);
                _cryptoService.IV = _initVector;
                _cryptoService.Key = _encryptKey;

                _memStream = new MemoryStream(byteArray);
                _memStream.Position = 0;
                _memStream.Flush();
                _cryptoStream = new CryptoStream(_memStream, _cryptoService.CreateDecryptor(_encryptKey, _initVector), CryptoStreamMode.Read);

                _cryptoStream.Read(byteArray, 0, byteArray.Length);

                string result = Encoding.Unicode.GetString(_memStream.ToArray());

                // If the text holds no marker, LastIndexOf returns -1 and Substring throws.
                result = result.Substring(0, result.LastIndexOf("[~eos~]"));
                return result;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        private byte[] ConvertStringToByteArray(string s)
        {
            return Encoding.GetEncoding("Unicode").GetBytes(s);
        }

        /// <summary>
        /// Only the first 8 bytes are kept. A key "abcdefgh" becomes 16 UTF-16 bytes, and only
        /// "abcd" is used. Keys shorter than 4 characters make Array.Copy throw.
        /// </summary>
        private byte[] GetLegalLengthKey(byte[] InitialKey)
        {
            KeySizes keySize = this._cryptoService.LegalKeySizes[0];
            int legalLength = 8;
            byte[] result = new byte[legalLength];
            System.Array.Copy(InitialKey, result, legalLength);
            return result;
        }
        #endregion
    }
}

/*
 * Wraps AES in CBC mode with PKCS7 padding around one key and IV, and encrypts or decrypts whole
 * byte arrays. Both directions push the data through a CryptoStream over a MemoryStream, using the
 * transform produced by Encryptor or Decryptor.
 */
using System;
using System.Linq;
using System.Security.Cryptography;
using System.IO;

namespace ZenneRa.Security
{
    public class AesEncryptionMethod : IEncryptionMethod
    {
        /// <summary>
        /// IV used by the one-argument constructor, so every instance built that way shares it.
        /// </summary>
        static byte[] sharedIV_128bits = new byte[]
        {
                0x3b, 0x43, 0xa1, 0xc0, 0xee, 0xff, 0x4f, 0x90,
                0x7b, 0xb0, 0xc0, 0x8c, 0x56, 0xb9, 0x0c, 0x1d
        };

        readonly byte[] key; // With AES on .Net the valid key size is 128-bit, 192-bit and 256-bit

        readonly byte[] iv;
        readonly AesManaged aesAlg;

        #region Construct

        public AesEncryptionMethod(byte[] key)
            : this(key, sharedIV_128bits)
        {
        }

        /// <summary>
        /// Only 16- or 32-byte keys are accepted, giving AES-128 or AES-256; a 24-byte key throws
        /// ArgumentException. The IV must be 16 bytes to match the 128-bit block, or setting
        /// aesAlg.IV throws.
        /// </summary>
        public AesEncryptionMethod(byte[] key, byte[] iv)
        {
            // Check arguments
            if (key == null || iv == null)
                throw new ArgumentNullException();

            this.key = key;
            this.iv = iv;

            aesAlg = new AesManaged();

            switch (key.Length)
            {
                case 16:
                    aesAlg.KeySize = 128;
                    break;
                case 32:
                    aesAlg.KeySize = 256;
                    break;
                default:
                    throw new ArgumentException("Invalid key length");
            }

            aesAlg.BlockSize = 128;

            aesAlg.Mode = CipherMode.CBC;
            aesAlg.Key = key;
            aesAlg.IV = iv;
            aesAlg.Padding = PaddingMode.PKCS7;
        }

        #endregion

        /// <summary>
        /// Each read builds a new transform from the stored key and IV, so callers never share
        /// transform state.
        /// </summary>
        public ICryptoTransform Encryptor
        {
            get
            {
                return aesAlg.CreateEncryptor(key, iv);
            }
        }

        public ICryptoTransform Decryptor
        {
            get
            {
                return aesAlg.CreateDecryptor(key, iv);
            }
        }

        /// <summary>
        /// FlushFinalBlock writes the padded last block before ToArray reads the buffer; without it
        /// the tail is lost. With PKCS7 a 20-byte input gives 32 bytes, and a 16-byte input also
        /// gives 32.
        /// </summary>
        public byte[] Encrypt(byte[] plainText)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                using (CryptoStream cs = new CryptoStream(ms, Encryptor, CryptoStreamMode.Write))
                {
                    cs.Write(plainText, 0, plainText.Length);
                    cs.FlushFinalBlock();
                    
                    return ms.ToArray();
                }
            }
        }

        public byte[] Decrypt(byte[] cipherText)
        {

            byte[] roundtrip = null;
            using (MemoryStream ms = new MemoryStream(cipherText))
            {
                using (CryptoStream cs = new CryptoStream(ms, Decryptor, CryptoStreamMode.Read))
                {
                    // The plaintext is never longer than the ciphertext, so a buffer of that size
                    // holds it; Read is repeated until it returns 0.
                    byte[] temp = new byte[cipherText.Length];
                    int plainTextLength = 0, read;
                    while ((read = cs.Read(temp, plainTextLength, temp.Length - plainTextLength)) > 0)
                        plainTextLength += read;

                    if (plainTextLength == temp.Length)
                    {
                        roundtrip = temp;
                    }
                    else
                    {
                        // Trims to the bytes actually read; for example, 32 ciphertext bytes
                        // holding 20 plaintext bytes give a 20-byte result.
                        roundtrip = new byte[plainTextLength];
                        Array.Copy(temp, roundtrip, plainTextLength);
                    }
                    
                }
            }
            return roundtrip;
        }

    }
}

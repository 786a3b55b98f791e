/*
 * Declares a symmetric cipher that gives callers both stream transforms and one-call byte-array
 * encryption and decryption.
 */
using System.Security.Cryptography;

namespace ZenneRa.Security
{
    public interface IEncryptionMethod
    {
        ICryptoTransform Encryptor { get; }
        ICryptoTransform Decryptor { get; }
        byte[] Encrypt(byte[] plaintext);
        byte[] Decrypt(byte[] ciphertext);
    }
}

/*
 * Supplies one AES encryption method built from a fixed 16-byte key, created on the first read of
 * Primary and returned by every later read.
 */
namespace ZenneRa.Security
{
    public static class EncryptionManager
    {
        #region primaryEncryptionMethod

        static byte[] primaryKey = new byte[]
        {
                0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00,
                0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00
        };

        static IEncryptionMethod primary = null;
        public static IEncryptionMethod Primary
        {
            get
            {
                if (primary == null)
                {
                    primary = new AesEncryptionMethod(primaryKey);
                }
                return primary;
            }
        }

        #endregion

    }
}

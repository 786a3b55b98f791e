using System;
using System.IO;
using System.Security.Cryptography;

namespace ZenneRa.Security
{
    public class Serializer
    {
        // the base serializer
        System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter;
        IEncryptionMethod encryption;

        // Constructors
        public Serializer()
        {
            formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            encryption = null;
        }
        public Serializer(IEncryptionMethod encryption)
        {
            formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            this.encryption = encryption;
        }

        public void Serialize(Stream writer, object obj)
        {
            if (encryption == null)
            {
                formatter.Serialize(writer, obj);
            }
            else
            {
                using (CryptoStream cs = new CryptoStream(writer, encryption.Encryptor, CryptoStreamMode.Write))
                {
                    formatter.Serialize(cs, obj);
                }
            }
        }

        public void Serialize(String path, object obj)
        {
            using (FileStream fs = new FileStream(path, FileMode.Create, FileAccess.Write))
            {
                Serialize(fs, obj);
            }
        }

        public object Deserialize(Stream reader)
        {
            if (encryption == null)
            {
                return formatter.Deserialize(reader);
            }
            else
            {
                using (CryptoStream cs = new CryptoStream(reader, encryption.Decryptor, CryptoStreamMode.Read))
                {
                    return formatter.Deserialize(cs);
                }
            }
        }

        public object Deserialize(String path)
        {
            using (FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read))
            {
                return Deserialize(fs);
            }
        }
    }
}

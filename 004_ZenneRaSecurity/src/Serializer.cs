/*
 * Writes and reads object graphs with BinaryFormatter, either plainly or through the encryption
 * method's transforms wrapped in a CryptoStream. The path overloads open a file and hand it to the
 * stream overloads. On reading, OwnTypesBinder decides which types a stream may name.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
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
            formatter.Binder = new OwnTypesBinder();
            encryption = null;
        }
        /// <summary>
        /// Passing null gives the same plain, unencrypted behaviour as the parameterless
        /// constructor.
        /// </summary>
        public Serializer(IEncryptionMethod encryption)
        {
            formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            formatter.Binder = new OwnTypesBinder();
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
                // Disposing the CryptoStream writes the final padded block. By default it also
                // closes the writer passed in.
                using (CryptoStream cs = new CryptoStream(writer, encryption.Encryptor, CryptoStreamMode.Write))
                {
                    formatter.Serialize(cs, obj);
                }
            }
        }

        public void Serialize(String path, object obj)
        {
            // FileMode.Create truncates an existing file before writing.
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
                // The reader is closed when the CryptoStream is disposed, just as the writer is
                // when serializing.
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

    // Lets a stream name only the program's own types and the lists that hold them, so that
    // reading a file builds no other type.
    sealed class OwnTypesBinder : SerializationBinder
    {
        public override Type BindToType(string assemblyName, string typeName)
        {
            // Passing true makes an unresolvable name throw here, before the type is checked.
            Type type = Type.GetType(typeName + ", " + assemblyName, true);
            if (!IsOwn(type))
                throw new SerializationException("The stream names a type that is not allowed: " + type);
            return type;
        }

        /// <summary>
        /// Accepts any type whose assembly name starts with "ZenneRa". It also accepts a
        /// List&lt;&gt; or a type nested in ObservableCollection&lt;&gt; when every generic
        /// argument passes, checked recursively. For example, List&lt;T&gt; with T from a ZenneRa
        /// assembly passes, but List&lt;string&gt; fails.
        /// </summary>
        static bool IsOwn(Type type)
        {
            if (type.Assembly.GetName().Name.StartsWith("ZenneRa"))
                return true;
            if (!type.IsGenericType)
                return false;
            Type definition = type.GetGenericTypeDefinition();
            return (definition == typeof(List<>) || definition.DeclaringType == typeof(ObservableCollection<>))
                && type.GetGenericArguments().All(IsOwn);
        }
    }
}

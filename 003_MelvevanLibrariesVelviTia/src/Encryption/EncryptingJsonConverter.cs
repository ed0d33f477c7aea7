using System;
using Newtonsoft.Json;

namespace Melvevan.Libraries.VelviTia.Encryption
{
    /// <summary>
    /// Used to added encryption support for string properties that are serialized with this converter
    /// </summary>
    public class EncryptingJsonConverter : JsonConverter
    {
        private readonly string _encryptionKey;
        public EncryptingJsonConverter(string encryptionKey)
        {
            _encryptionKey = encryptionKey ?? throw new ArgumentNullException(nameof(encryptionKey));
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            string valueToSerialize = (string)value;

            if (string.IsNullOrEmpty(valueToSerialize))
            {
                writer.WriteNull();
                return;
            }
            var encryptedValue = Utils.Encrypt(valueToSerialize, _encryptionKey);
            writer.WriteValue(encryptedValue);
        }

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            var valueToDeserialize = reader.Value as string;

            if (string.IsNullOrEmpty(valueToDeserialize))
            {
                return reader.Value;
            }

            try
            {
                return Utils.Decrypt(valueToDeserialize, _encryptionKey);
            }
            catch
            {
                //Something went wrong while trying to decrypt the string, this could be because our data wasn't encrypted to begin with
                //so this is likely a legacy data issue...
                return valueToDeserialize;
            }
        }

        public override bool CanConvert(Type objectType)
        {
            return objectType == typeof(string);
        }
    }
}

namespace Melvevan.Libraries.VelviTia.Serialization
{
    public static class SerializationExtensions
    {
        /// <summary>
        /// The object that Utils.BinarySerializeObject turned into this string.
        /// </summary>
        public static T BinaryDeserializeObject<T>(this string value) => Utils.BinaryDeserializeObject<T>(value, null);
    }
}

/*
 * Typed API reply: a success flag, a message and a value.
 */
namespace CommonLicensing.Lib.Models
{
    public class GenericResult<T>
    {
        public bool Success { get; set; }

        public string Message { get; set; }

        public T Value { get; set; }
    }
}

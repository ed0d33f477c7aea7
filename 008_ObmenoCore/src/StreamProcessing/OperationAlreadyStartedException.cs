/*
 * Exception type with no members of its own: each constructor passes its arguments to Exception,
 * and the protected one taking SerializationInfo lets [Serializable] instances be rebuilt from
 * serialized data.
 */
using System;
using System.Runtime.Serialization;

namespace Obmeno.Core.StreamProcessing
{
    [Serializable]
    public class OperationAlreadyStartedException : Exception
    {
        public OperationAlreadyStartedException()
        {
        }

        public OperationAlreadyStartedException(string message) : base(message)
        {
        }

        public OperationAlreadyStartedException(string message, Exception inner) : base(message, inner)
        {
        }

        protected OperationAlreadyStartedException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}

/*
 * Declares an internal serializable exception type that passes its message, inner exception and
 * serialization data straight to System.Exception and adds no state of its own.
 */
using System;
using System.Runtime.Serialization;

namespace ModuleSupport
{
    [Serializable]
    internal class Exception : System.Exception
    {
        protected Exception(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        public Exception(string message, System.Exception innerException) : base(message, innerException)
        {
        }

        public Exception(string message) : base(message)
        {
        }
    }
}

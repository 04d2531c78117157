/*
 * Gives the optimizer its own exception type. It has the three standard constructors. The
 * protected serialization constructor, together with the Serializable attribute, lets instances
 * pass through the runtime's serialization.
 */
using System;
using System.Runtime.Serialization;

namespace Calronia.Optimize.Exceptions
{
    [Serializable]
    public class OptimizeException : Exception
    {
        public OptimizeException()
        {
        }

        public OptimizeException(string message)
            : base(message)
        {
        }

        public OptimizeException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        protected OptimizeException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}

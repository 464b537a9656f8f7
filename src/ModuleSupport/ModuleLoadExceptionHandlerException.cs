/*
 * Carries two exceptions from a failed module load: the primary one as InnerException and a later
 * one in NestedException. ToString prints both inside marked start and end sections. The
 * serialization constructor and GetObjectData write and read the nested exception under one shared
 * key, so it survives a serialization round trip.
 */
using System;
using System.Runtime.Serialization;
using System.Security;

namespace ModuleSupport
{
    [Serializable]
    internal class ModuleLoadExceptionHandlerException : ModuleLoadException
    {
        /// <summary>
        /// Placeholders in order: exception type, message, primary (inner) exception text, nested
        /// exception text.
        /// </summary>
        private const string formatString = "\n{0}: {1}\n--- Start of primary exception ---\n{2}\n--- End of primary exception ---\n\n--- Start of nested exception ---\n{3}\n--- End of nested exception ---\n";

        private System.Exception nestedException;

        protected ModuleLoadExceptionHandlerException(SerializationInfo info, StreamingContext context) :
            base(info, context)
        {
            // The key "NestedException" must match the one GetObjectData writes, or GetValue
            // throws because the entry is missing.
            NestedException = (System.Exception)info.GetValue("NestedException", typeof(System.Exception));
        }

        public ModuleLoadExceptionHandlerException(string message, System.Exception innerException,
            System.Exception nestedException) : base(message, innerException)
        {
            NestedException = nestedException;
        }

        public System.Exception NestedException
        {
            get { return nestedException; }
            set { nestedException = value; }
        }

        public override string ToString()
        {
            // A missing inner or nested exception prints as an empty section instead of throwing.
            var innerText = InnerException != null ? InnerException.ToString() : string.Empty;
            var nestedText = NestedException != null ? NestedException.ToString() : string.Empty;
            return string.Format(
                formatString,
                GetType(), (Message != null) ? Message : string.Empty, (innerText != null) ? innerText : string.Empty, (nestedText != null) ? nestedText : string.Empty);
        }

        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("NestedException", NestedException, typeof(System.Exception));
        }
    }
}

/*
 * Exception that carries both the primary load failure, as InnerException, and a nested exception
 * thrown while handling it. ToString prints the type and message, then each of the two exceptions
 * between start and end marker lines. Serialization stores the nested one under the key
 * NestedException so the deserializing constructor can restore it.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Permissions;
namespace ModuleLoading
{
    [Serializable]
    internal class ModuleLoadExceptionHandlerException : ModuleLoadException
    {
        private const string formatString = "\n{0}: {1}\n--- Start of primary exception ---\n{2}\n--- End of primary exception ---\n\n--- Start of nested exception ---\n{3}\n--- End of nested exception ---\n";
        private Exception m_NestedException;
        public Exception NestedException
        {
            get
            {
                return this.m_NestedException;
            }
            set
            {
                this.m_NestedException = value;
            }
        }
        public ModuleLoadExceptionHandlerException(string message, Exception innerException, Exception nestedException) : base(message, innerException)
        {
            this.NestedException = nestedException;
        }
        protected ModuleLoadExceptionHandlerException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            this.NestedException = (Exception)info.GetValue("NestedException", typeof(Exception));
        }
        public override string ToString()
        {
            // A missing inner or nested exception prints as an empty block between its markers,
            // and a null Message prints as an empty string.
            string innerText = (this.InnerException == null) ? string.Empty : this.InnerException.ToString();
            string nestedText = (this.NestedException == null) ? string.Empty : this.NestedException.ToString();
            return string.Format(formatString, new object[]
            {
                base.GetType(),
                (this.Message == null) ? string.Empty : this.Message,
                innerText,
                nestedText
            });
        }
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // The key and type here must match the GetValue call in the deserializing constructor.
            info.AddValue("NestedException", this.NestedException, typeof(Exception));
        }
    }
}

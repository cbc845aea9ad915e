/*
 * Exception raised when a C++ module fails to load. The Nested constant holds the text for a
 * second exception thrown while the first was being handled, and the protected constructor lets
 * the exception be deserialized.
 */
using MillingParamsDotNet;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Permissions;
namespace ModuleLoading
{
    [Serializable]
    internal class ModuleLoadException : Exception
    {
        public const string Nested = "A nested exception occurred after the primary exception that caused the C++ module to fail to load.\n";
        public ModuleLoadException(string message) : base(message)
        {
        }
        public ModuleLoadException(string message, Exception innerException) : base(message, innerException)
        {
        }
        protected ModuleLoadException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}

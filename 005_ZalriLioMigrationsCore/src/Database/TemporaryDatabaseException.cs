/*
 * Exception raised when a temporary database cannot be set up. It carries a message and keeps the
 * underlying cause as the inner exception.
 */
using System;

namespace ZalriLio.Migrations.Core.Database
{
    public class TemporaryDatabaseException : Exception
    {
        public TemporaryDatabaseException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}

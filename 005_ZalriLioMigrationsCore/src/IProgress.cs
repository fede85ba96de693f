/*
 * Declares the logging callbacks for info, warning and error messages, each built from a format
 * string and arguments.
 */
using System;

namespace ZalriLio.Migrations.Core
{
    public interface IProgress
    {
        void LogInfo(string formatString, params Object[] args);
        void LogWarning(string formatString, params Object[] args);
        void LogError(string formatString, params Object[] args);
    }
}

/*
 * Exception for a missing or wrong-typed TOML setting, with the message formatted as "reason:
 * key".
 */
using System;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml
{
    internal class SettingException : Exception
    {
        public SettingException(string invalidValueInStringArray, string join)
            : base($"{invalidValueInStringArray}: {join}")
        {
        }
    }
}

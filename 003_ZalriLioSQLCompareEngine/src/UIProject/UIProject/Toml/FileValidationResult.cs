/*
 * Reports a file check as either success or one FileError; IsValid is true exactly when no error
 * is set.
 */
namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml
{
    public class FileValidationResult
    {
        public enum FileError
        {
            FileNotFound,
            NotATomlFile
        }

        public FileError? Error { get; }
        public bool IsValid => !Error.HasValue;

        /// <summary>
        /// Private, so an instance can be created only through WithSuccess or WithError.
        /// </summary>
        private FileValidationResult(FileError? error)
        {
            Error = error;
        }

        public static FileValidationResult WithSuccess()
        {
            return new FileValidationResult(null);
        }

        public static FileValidationResult WithError(FileError error)
        {
            return new FileValidationResult(error);
        }
    }
}

using System;
using ZalriLio.Legacy.Serialization;

namespace ZalriLio.SQLCompare.Engine.Model
{
    /// <summary>
    ///   <para>Represents an empty database data source for comparison that can be serialised.</para>
    /// </summary>
    [Serializable]
    public class EmptyDatabaseSource : IDataSource, IZalriLioSerializable
    {
        #region IDataSource Members

        /// <summary>
        ///   Equal checks to see if the returned data source different to either this, or of the same type, i.e. same database/server
        /// </summary>
        public bool IsDifferentSource(IDataSource newDataSource)
        {
            // Any two empty sources count as the same; a null argument or a source of any other
            // kind counts as different.
            return newDataSource as EmptyDatabaseSource == null;
        }

        /// <summary>
        ///   Clone creates a new instance of a Data Source
        /// </summary>
        /// <remarks>
        ///   returns the IDataSource as a new instance.
        /// </remarks>
        public IDataSource Clone()
        {
            // Version is the only state, so copying it gives an equal source.
            var source = new EmptyDatabaseSource() {Version = this.Version};
            return source;
        }

        /// <summary>
        ///   The server name for the <see cref = "IDataSource" />.
        /// </summary>
        public string ServerName
        {
            // Fixed values; the setters throw NotSupportedException rather than silently dropping
            // a name.
            get => "";
            set => throw new NotSupportedException();
        }

        /// <summary>
        ///   The database name for the <see cref = "IDataSource" />.
        /// </summary>
        public string DatabaseName
        {
            get => "Empty";
            set => throw new NotSupportedException();
        }

        /// <summary>
        ///   Is this Data Source writable
        /// </summary>
        public bool IsWriteable => false;

        public bool IsValid => true;

        public string FurId => "empty";

        #endregion

        #region IZalriLioSerializable Members

        /// <summary>
        /// There is no state to read or write, so any version is accepted.
        /// </summary>
        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            return true;
        }

        public void Serialize(ISerializeFormatter formatter)
        {
        }

        /// <summary>
        ///   The version of the IDatasource
        /// </summary>
        public int Version { get; private set; } = 1;

        #endregion
    }
}

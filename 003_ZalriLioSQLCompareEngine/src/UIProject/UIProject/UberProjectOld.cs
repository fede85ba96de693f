namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject
{
    /// <summary>
    /// A project read from an old SQL Compare project file; saving writes the current format.
    /// </summary>
    public class UberProjectOldSqlCompare : Project
    {
        public UberProjectOldSqlCompare()
        {
            m_DeserializationMode = UberProjectDeserializationMode.SQLCompare;
        }
    }

    /// <summary>
    /// A project read from an old SQL Data Compare project file; saving writes the current format.
    /// </summary>
    public class UberProjectOldDataCompare : Project
    {
        public UberProjectOldDataCompare()
        {
            m_DeserializationMode = UberProjectDeserializationMode.SQLDataCompare;
        }
    }
}

/*
 * Exposes a single SQL text through a read-only property.
 */
namespace ZalriLio.Migrations.Core
{
    public interface ISqlScript
    {
        string Sql { get; }
    }
}

namespace ZalriLio.Migrations.Core.MigrationHistories
{
    /// <summary>
    /// One migration of a history: its timestamp (its identity) and its place in the order.
    /// Compared by value.
    /// </summary>
    public class Migration
    {
        public int Order { get; set; }

        public string Timestamp { get; set; }

        public override bool Equals(object obj) => obj is Migration other && other.Order == Order && other.Timestamp == Timestamp;

        public override int GetHashCode() => Order ^ (Timestamp ?? "").GetHashCode();
    }
}

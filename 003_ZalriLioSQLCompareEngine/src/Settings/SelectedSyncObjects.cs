/*
 * Keeps the names picked for synchronization as an ordered list, which can be built by replaying
 * an old project's select and deselect actions. The list is read and written through the formatter
 * under "Objects". Deployment options carry no values, so all their instances compare equal and
 * serialize to nothing.
 */
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ZalriLio.Legacy.Serialization;

namespace ZalriLio.SQLCompare.Engine.Settings
{
    /// <summary>The objects chosen for synchronization, by name, in a project.</summary>
    public class SelectedSyncObjects : IZalriLioSerializable
    {
        /// <summary>
        /// Names are kept in first-selection order. Replaying actions adds no duplicates, but
        /// Deserialize keeps whatever list was stored.
        /// </summary>
        private List<string> m_Objects = new List<string>();

        /// <summary>The project (of either project class) these belong to.</summary>
        public object Project { get; set; }

        public int Version => 1;

        public SelectedSyncObjects Clone() => new SelectedSyncObjects { Project = Project, m_Objects = new List<string>(m_Objects) };

        /// <summary>
        /// Compares the names in order and ignores Project, so [a, b] against [b, a] gives false.
        /// </summary>
        public bool LightweightEquals(SelectedSyncObjects other) => other != null && other.m_Objects.SequenceEqual(m_Objects);

#pragma warning disable CS0618
        /// <summary>Replays the selection actions of an old SQL Compare project.</summary>
        public static SelectedSyncObjects SelectedObjectsFromUserActions(IList actions, object project)
        {
            var selection = new SelectedSyncObjects { Project = project };
            foreach (UserActionItem item in actions.OfType<UserActionItem>())
            {
                string name = System.Convert.ToString(item.Data);
                // Actions apply in list order: select a, select b, deselect a leaves [b]. Names
                // are matched case-sensitively.
                if (item.Action == UserAction.SelectItem && !selection.m_Objects.Contains(name)) selection.m_Objects.Add(name);
                else if (item.Action == UserAction.DeselectItem) selection.m_Objects.Remove(name);
                else if (item.Action == UserAction.DeselectAll) selection.m_Objects.Clear();
            }
            return selection;
        }
#pragma warning restore CS0618

        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            // A missing list gives an empty selection. A stored item that is not a string makes
            // Cast throw InvalidCastException.
            m_Objects = (formatter.ReadList("Objects") ?? new ArrayList()).Cast<string>().ToList();
            // The names are loaded even when the version is not 1; only the return value reports
            // the mismatch.
            return versionId == 1;
        }

        public void Serialize(ISerializeFormatter formatter)
        {
            formatter.Write("Objects", m_Objects.Cast<object>().ToList());
        }
    }

    /// <summary>The deployment settings of a project; it holds none of its own yet.</summary>
    public class SC_DeploymentOptions : IZalriLioSerializable
    {
        public object Project { get; set; }

        public int Version => 1;

        public SC_DeploymentOptions Clone() => new SC_DeploymentOptions { Project = Project };

        /// <summary>
        /// Every instance equals every other, and GetHashCode returns one constant so that hashing
        /// agrees with this.
        /// </summary>
        public override bool Equals(object obj) => obj is SC_DeploymentOptions;

        public override int GetHashCode() => 1;

        public bool Deserialize(int versionId, ISerializeFormatter formatter) => versionId == 1;

        public void Serialize(ISerializeFormatter formatter)
        {
        }
    }
}

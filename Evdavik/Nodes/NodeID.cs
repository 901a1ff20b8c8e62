namespace Evdavik.Nodes
{
    /// <summary>
    /// Identifies a node of the navigation tree by its path of texts, e.g. "Unternehmen\Bilanz".
    /// </summary>
    public class NodeID
    {
        public string name;

        public NodeID(string name)
        {
            this.name = name;
        }

        public override string ToString()
        {
            return name;
        }
    }
}

using System.Collections.Generic;
using System.ComponentModel;
using dbZavpit;
using dbZavpitReports;

namespace Zavpit
{
    /// <summary>
    /// A node of the plan's tree. Its children are rebuilt from the plan's data by Fill.
    /// </summary>
    public class Node
    {
        string name;

        public Node(Node parent, string key, string name, string toolTip)
        {
            Parent = parent;
            ID = parent == null ? key : parent.ID + "/" + key;
            this.name = name;
            ToolTip = toolTip;
            Children = new List<Node>();
        }

        /// <summary>Unique in the tree and the same after a refill.</summary>
        [Browsable(false)]
        public string ID { get; private set; }

        [ReadOnly(true)]
        public virtual string Name { get { return name; } set { name = value; } }

        /// <summary>The caption of the properties box.</summary>
        [Browsable(false)]
        public string ToolTip { get; private set; }

        [Browsable(false)]
        public Node Parent { get; private set; }

        [Browsable(false)]
        public List<Node> Children { get; internal set; }

        [Browsable(false)]
        public object Tag { get; protected set; }

        [Browsable(false)]
        public DataSetZavpit Data { get { return ((Property)GetRoot()).data; } }

        [Browsable(false)]
        public DataSetZavpitReports Report { get { return ((Property)GetRoot()).report; } }

        /// <summary>
        /// Rebuilds the node's children from the data; a plain node refills the ones it has.
        /// </summary>
        public virtual void Fill()
        {
            foreach (Node child in Children) child.Fill();
        }

        public Node GetRoot()
        {
            Node node = this;
            while (node.Parent != null) node = node.Parent;
            return node;
        }

        /// <summary>The node itself or its first descendant of type T, depth-first.</summary>
        public Node Find<T>() where T : Node
        {
            return Find(n => n is T);
        }

        /// <summary>The first node of that name, depth-first.</summary>
        public Node Find(string name)
        {
            return Find(n => n.Name == name);
        }

        public Node FindByTag(object tag)
        {
            return Find(n => n.Tag != null && n.Tag.Equals(tag));
        }

        Node Find(System.Predicate<Node> match)
        {
            if (match(this)) return this;
            foreach (Node child in Children)
            {
                Node found = child.Find(match);
                if (found != null) return found;
            }
            return null;
        }

        public Node GetCatalog()
        {
            return GetRoot().Find<Catalog>();
        }

        public override string ToString()
        {
            return Name;
        }
    }
}

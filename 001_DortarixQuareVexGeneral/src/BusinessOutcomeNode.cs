/*
 * Builds a tree of business outcome nodes, each holding an id, a name, a selectable flag and a
 * child list that the constructor creates empty. Children can be appended or put in front, and
 * GetNode searches the subtree below a node.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class BusinessOutcomeNode : IBusinessOutcomeNode
    {
        public int Count
        {
            get
            {
                return this.Children.Count;
            }
        }

        public string Name { get; private set; }

        public int Id { get; private set; }

        public bool Selectable { get; private set; }

        public IBusinessOutcomeList Children { get; private set; }

        public BusinessOutcomeNode(int id, string name, bool selectable)
        {
            this.Name = name;
            this.Id = id;
            this.Selectable = selectable;
            this.Children = new BusinessOutcomeList();
        }

        public void AddChild(IBusinessOutcomeNode bo)
        {
            this.Children.Add(bo);
        }

        public void AddChildFirst(IBusinessOutcomeNode bo)
        {
            this.Children.AddFirst(bo);
        }

        public override string ToString()
        {
            return this.Name;
        }

        /// <summary>
        /// Searches depth-first: each child is compared, then its own subtree is searched before
        /// the next child, so the first match in that order wins. The node itself is never
        /// compared, and null means no descendant has the id.
        /// </summary>
        public IBusinessOutcomeNode GetNode(int id)
        {
            foreach (IBusinessOutcomeNode node in this.Children)
            {
                if (node.Id == id)
                {
                    return node;
                }

                var foundNode = node.GetNode(id);

                if (foundNode != null)
                {
                    return foundNode;
                }
            }

            return null;
        }
    }
}

/*
 * Keeps a grid row node's children in a list and mirrors every change onto the owning GridRowNode,
 * so the list and the owner's own child records move together. Add and Insert stamp each child
 * with the owner's grid and with this collection as its owner, and the remove methods clear the
 * child's grid. The generic and non-generic list interfaces both route to the same public methods,
 * converting object arguments with as. Replacing an element by index, copying to an array and the
 * synchronization members throw instead of acting.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace App.Events
{
    /// <summary>
    /// Class:          ChildNodeCollection
    /// Description:    Holds the child nodes of a grid row node
    /// </summary>
    public class ChildNodeCollection : IList<GridRowNode>, IList
    {
        /// <summary>
        /// Both the list and the owner must change together; each mutator updates both.
        /// </summary>
        internal List<GridRowNode> items;
        internal GridRowNode owner;

        internal ChildNodeCollection(GridRowNode owner)
        {
            this.owner = owner;
            this.items = new List<GridRowNode>();
        }

        public void Add(GridRowNode item)
        {
            item.Grid = owner.Grid;
            // Read before adding so it can detect the first child appearing under the owner.
            bool bHadChildren = owner.HasChildren;
            item.OwnerCollection = this;
            items.Add(item);
            owner.AddChildNode(item);
            // Repaints the owner's row only when it gains its first child and is shown in a grid
            // at RowIndex 0 or more; later adds skip the repaint, and Insert has no such step.
            if (!bHadChildren && owner.Grid != null && owner.RowIndex >= 0)
            {
                owner.Grid.InvalidateRow(owner.RowIndex);
            }
        }

        public GridRowNode Add(string text)
        {
            GridRowNode node = new GridRowNode();
            Add(node);
            // The text goes into Cells[0] after the node is attached, so the node needs at least
            // one cell.
            node.Cells[0].Value = text;
            return node;
        }

        public GridRowNode Add(params object[] values)
        {
            GridRowNode node = new GridRowNode();
            Add(node);
            int nCell = 0;
            // If there are more values than cells, the method throws before any cell is written.
            // For example, with 3 cells, 2 values fill cells 0 and 1 and leave cell 2 as it was,
            // while 4 values throw.
            if (values.Length > node.Cells.Count)
            {
                throw new ArgumentOutOfRangeException(App.Core.StringTable.TooManyValuesMessage());
            }
            foreach (object value in values)
            {
                node.Cells[nCell].Value = value;
                nCell++;
            }
            return node;
        }

        public void Insert(int index, GridRowNode item)
        {
            item.Grid = owner.Grid;
            item.OwnerCollection = this;
            items.Insert(index, item);
            owner.InsertChildNode(index, item);
        }

        public bool Remove(GridRowNode item)
        {
            // The owner is notified and the child's grid is cleared even when the item is not in
            // this list; the return value reports only whether the list held it.
            owner.RemoveChildNode(item);
            item.Grid = null;
            return items.Remove(item);
        }

        public void RemoveAt(int index)
        {
            // Reading by index first makes an out-of-range index throw before the owner or the
            // node is touched.
            GridRowNode node = items[index];
            owner.RemoveChildNode(node);
            node.Grid = null;
            items.RemoveAt(index);
        }

        public void Clear()
        {
            // Unlike Remove, this does not reset the children's Grid or OwnerCollection.
            owner.ClearNodes();
            items.Clear();
        }

        public int IndexOf(GridRowNode item)
        {
            return items.IndexOf(item);
        }

        public GridRowNode this[int index]
        {
            get
            {
                return items[index];
            }
            set
            {
                // Assigning an element by index always throws; changes go through Insert and
                // RemoveAt.
                throw new Exception(App.Core.StringTable.NotSupportedMessage());
            }
        }

        public bool Contains(GridRowNode item)
        {
            return items.Contains(item);
        }

        public void CopyTo(GridRowNode[] array, int arrayIndex)
        {
            throw new Exception(App.Core.StringTable.NotSupportedMessage());
        }

        public int ChildCount
        {
            get
            {
                return items.Count;
            }
        }

        public bool ReadOnlyFlag
        {
            get
            {
                return false;
            }
        }

        int ICollection<GridRowNode>.Count
        {
            get
            {
                return ChildCount;
            }
        }

        bool ICollection<GridRowNode>.IsReadOnly
        {
            get
            {
                return ReadOnlyFlag;
            }
        }

        void IList.Remove(object value)
        {
            Remove(value as GridRowNode);
        }

        int IList.Add(object value)
        {
            // A value that is not a GridRowNode becomes null here, and Add then throws on its
            // first member access; the returned position comes from the node's Index.
            GridRowNode node = value as GridRowNode;
            Add(node);
            return node.Index;
        }

        void IList.RemoveAt(int index)
        {
            RemoveAt(index);
        }

        void IList.Clear()
        {
            Clear();
        }

        bool IList.IsReadOnly
        {
            get
            {
                return ReadOnlyFlag;
            }
        }

        bool IList.IsFixedSize
        {
            get
            {
                return false;
            }
        }

        int IList.IndexOf(object item)
        {
            return IndexOf(item as GridRowNode);
        }

        void IList.Insert(int index, object value)
        {
            Insert(index, value as GridRowNode);
        }

        int ICollection.Count
        {
            get
            {
                return ChildCount;
            }
        }

        bool IList.Contains(object value)
        {
            return Contains(value as GridRowNode);
        }

        void ICollection.CopyTo(Array array, int index)
        {
            throw new Exception(App.Core.StringTable.NotSupportedMessage());
        }

        object IList.this[int index]
        {
            get
            {
                return this[index];
            }
            set
            {
                throw new Exception(App.Core.StringTable.NotSupportedMessage());
            }
        }

        public IEnumerator<GridRowNode> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        bool ICollection.IsSynchronized
        {
            get
            {
                // Both synchronization members throw, so code that reads IsSynchronized or locks
                // on SyncRoot of this collection fails.
                throw new Exception(App.Core.StringTable.NotSupportedMessage());
            }
        }

        object ICollection.SyncRoot
        {
            get
            {
                throw new Exception(App.Core.StringTable.NotSupportedMessage());
            }
        }
    }
}

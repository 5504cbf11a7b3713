using System;
using System.Collections;
using System.Collections.Generic;

namespace BusinessLogic
{
    /// <summary>
    /// Tracks changes against a base copy: items holds the base, addedItems the new entries and
    /// removedItems the base entries dropped since. Only base items can appear in removedItems.
    /// </summary>
    public class SList<T> : IEnumerable<T> where T : class
    {
        private List<T> addedItems;
        private List<T> removedItems;
        private List<T> items;

        public SList(IEnumerable<T> i)
        {
            this.addedItems = new List<T>();
            this.removedItems = new List<T>();
            this.items = new List<T>(i);
        }

        public SList()
        {
            this.addedItems = new List<T>();
            this.removedItems = new List<T>();
            this.items = new List<T>();
        }

        /// <summary>
        /// Removed items are not counted, while enumeration still yields them. With 3 base items, 1
        /// removed and 2 added, Count is 4 but a foreach gives 5.
        /// </summary>
        public int Count { get { return addedItems.Count + items.Count; } }

        /*A list is changed if there is items added or removed.*/
        public bool Changed()
        {
            if (addedItems.Count > 0 || removedItems.Count > 0)
            {
                return true;
            }
            return false;
        }

        public void Add(T item)
        {
            addedItems.Add(item);
        }

        /// <summary>
        /// An item added since the base copy is dropped without a trace, so add-then-remove leaves
        /// no change to send. Only a base item is recorded as removed.
        /// </summary>
        public bool Remove(T item)
        {
            
            if (addedItems.Remove(item)) //first search in addedItems;
            {                
                return true;
            }
            else if( items.Remove(item)) //then check items.
            {
                removedItems.Add(item); //put removed items in the removed items list. To keep track of changes.
                return true;
            }
            else return false; //if not found then return false.
        }
        
        /**
         * These three functions is the main purpose of the SList.
         * By keeping track of modified/removed lists we can better communicate between the server and the client.
         * The plan is to have two identical copies of the SLists on them both. 
         * Then we can send only the changes and not the whole list when updating.
         * This is usefull in programs where you may typically remove or add a few items every now and then, but might contain large lists.
         */

        public List<T> GetAddedItems()
        {
            // Each getter returns a copy, so callers cannot change the tracked lists through it.
            return new List<T>(addedItems);
        }
        public List<T> GetRemovedItems()
        {
            return new List<T>(removedItems);
        }
        public List<T> GetItems()
        {
            return new List<T>(items);
        }

        IEnumerator<T> IEnumerable<T>.GetEnumerator()
        {
            return new SListEnumerator<T>(this);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new SListEnumerator<T>(this);
        }

        /// <summary>
        /// Walks removedItems, then items, then addedItems, switching lists when one runs out.
        /// Removed entries are yielded too, so callers that want the live list must skip them.
        /// </summary>
        public class SListEnumerator<U> : IEnumerator<U>
            where U : class
        {
            short listIdx;
            private IEnumerator<U> addedItemsEnumerator;
            private IEnumerator<U> removedItemsEnumerator;
            private IEnumerator<U> ItemsEnumerator;
            

            public SListEnumerator(SList<U> lst)
            {
                this.removedItemsEnumerator = lst.removedItems.GetEnumerator();
                this.ItemsEnumerator = lst.items.GetEnumerator();
                this.addedItemsEnumerator = lst.addedItems.GetEnumerator();
                this.listIdx = 0;
            }

            object IEnumerator.Current
            {
                get { return Current; }
            }

            /// <summary>
            /// Once a list is exhausted listIdx moves on and that list is never polled again. Only
            /// Reset goes back to the first list.
            /// </summary>
            bool IEnumerator.MoveNext()
            {
                if (this.listIdx == 0 && removedItemsEnumerator.MoveNext())
                {
                    return true;
                }
                this.listIdx = 1;
                if (this.listIdx == 1 && ItemsEnumerator.MoveNext())
                {
                    return true;
                }
                this.listIdx = 2;
                if (this.listIdx == 2)
                {
                    return addedItemsEnumerator.MoveNext();
                }

                throw new System.InvalidOperationException("");
            }

            void IEnumerator.Reset()
            {
                this.listIdx = 0;
                this.addedItemsEnumerator.Reset();
                this.removedItemsEnumerator.Reset();
                this.ItemsEnumerator.Reset();
            }

            public U Current
            {
                get
                {
                    if (this.listIdx == 0)
                    {
                        return removedItemsEnumerator.Current;
                    }
                    if (this.listIdx == 1)
                    {
                        return ItemsEnumerator.Current;
                    }
                    if (this.listIdx == 2)
                    {
                        return addedItemsEnumerator.Current;
                    }
                    throw new System.InvalidOperationException("");
                }
            }

            void IDisposable.Dispose()
            {
                this.addedItemsEnumerator.Dispose();
                this.removedItemsEnumerator.Dispose();
                this.ItemsEnumerator.Dispose();
            }
        }
    }
}

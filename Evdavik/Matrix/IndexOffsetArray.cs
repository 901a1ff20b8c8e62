/*
 * Presents a List<T> under shifted indices. Index i maps to list position i - lowerbound. With
 * lowerbound 1, after Add(a) and Add(b), this[1] is a and this[2] is b. Add, Contains, Remove,
 * Clear and Count ignore the offset. The Create factories return a plain List<T> when lowerbound
 * is 0, which the constructors reject. The indexed members are explicit interface implementations,
 * so callers reach them through the IList<T> that Create returns.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Evdavik.Matrix
{
    public class IndexOffsetArray<T> : IList<T>
    {
        IList<T> array;
        public int lowerbound { get; private set; }

        public IndexOffsetArray(int lowerbound)
        {
            array = new List<T>();
            if (lowerbound == 0) throw new InvalidProgramException("you should not use IndexOffsetArray with Offset=0");
            this.lowerbound = lowerbound;
        }

        public IndexOffsetArray(int lowerbound, int count)
        {
            // count only sets the list's capacity, so the array still starts empty and needs Add
            // before indexing.
            array = new List<T>(count);
            if (lowerbound == 0) throw new InvalidProgramException("you should not use IndexOffsetArray with Offset=0");
            this.lowerbound = lowerbound;
        }

        public static IList<T> Create(int lowerbound)
        {
            if (lowerbound == 0) return new List<T>();
            else return new IndexOffsetArray<T>(lowerbound);
        }
        public static IList<T> Create(int lowerbound, int count)
        {
            if (lowerbound == 0) return new List<T>(count);
            else return new IndexOffsetArray<T>(lowerbound,count);
        }

        #region IList<T> Members

        IEnumerator<T> IEnumerable<T>.GetEnumerator()
        {
            foreach (var item in array) yield return item;
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return array.GetEnumerator();
        }

        int IList<T>.IndexOf(T item)
        {
            int index = array.IndexOf(item);
            // A miss keeps the list's negative result unshifted; a hit is shifted, so with
            // lowerbound 1 the first item returns 1.
            return index < 0 ? index : index + lowerbound;
        }

        void IList<T>.Insert(int index, T item)
        {
            array.Insert(index - lowerbound, item);
        }

        void IList<T>.RemoveAt(int index)
        {
            array.RemoveAt(index - lowerbound);
        }

        T IList<T>.this[int index]
        {
            get { return array[index - lowerbound]; }
            set { array[index - lowerbound] = value; }
        }

        #endregion

        #region ICollection<T> Members

        public void Add(T item)
        {
            array.Add(item);
        }

        public void Clear()
        {
            array.Clear();
        }

        public bool Contains(T item)
        {
            return array.Contains(item);
        }
        void ICollection<T>.CopyTo(T[] array, int arrayIndex)
        {
            // arrayIndex refers to the target array and is not shifted.
            this.array.CopyTo(array, arrayIndex);
        }

        public int Count
        {
            get { return array.Count; }
        }

        bool ICollection<T>.IsReadOnly
        {
            get { return array.IsReadOnly; }
        }

        public bool Remove(T item)
        {
            return array.Remove(item);
        }

        #endregion
    }
}

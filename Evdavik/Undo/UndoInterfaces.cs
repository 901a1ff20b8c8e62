/*
 * Declares undo-related contracts: holders of a reference or an undo stack that raise an event
 * when it is replaced, objects given a CommandStack, and lists whose insert and remove operations
 * report success as a bool.
 */
using System;
using System.Windows.Forms;
using Evdavik.Undo;

namespace Evdavik.Undo
{
    public interface IReference<T> where T :class
    {
        event EventHandler ReferenceReplaced;
        T Reference { get; }
    }
    public interface IUndoStack
    {
        event EventHandler UndoStackReplaced;
        CommandStack UndoStack { get; }
    }
    public interface IUndoable
    {
        CommandStack UndoStack { get; set; }
    }
    public interface IUndoList<T>
    {
        bool Insert(T item, T itembefore);
        bool InsertAt(int index, T item);
        bool Remove(T item);
    }
}

namespace Evdavik.Undo
{
    /// <summary>
    /// The undo stack that IUndoStack and IUndoable hand around.
    /// </summary>
    public class CommandStack
    {
    }
}

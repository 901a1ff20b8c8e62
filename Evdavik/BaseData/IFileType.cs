namespace Evdavik.BaseData
{
    /// <summary>
    /// Stores information about file type
    /// </summary>
    public interface IFileType
    {
    /// <summary>
    /// Extension for file selection dialog
    /// </summary>
        string Extension { get; }

    /// <summary>
    /// for sorting: (idx is m_documenttype)
    /// </summary>
        string TypeName { get; }

        /// <summary>
        /// Does loading check if IsReadOnly ?
        /// </summary>
        bool IsReadOnly {get;}
    }
}

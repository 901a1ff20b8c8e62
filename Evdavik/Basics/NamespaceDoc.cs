namespace Evdavik.Basics
{
    /// <summary>
    /// Evdavik.Basics is imported by UserTableSettings, Cabinet and OptionsPageManager, which use
    /// nothing from it; this type makes the namespace exist.
    /// </summary>
    public static class NamespaceDoc
    {
    }
}

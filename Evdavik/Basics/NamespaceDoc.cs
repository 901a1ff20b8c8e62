namespace Evdavik.Basics
{
    /// <summary>
    /// Evdavik.Basics is imported by UserTableSettings (002), Cabinet (004) and OptionsPageManager
    /// (005), which use nothing from it; this type makes the namespace exist.
    /// </summary>
    public static class NamespaceDoc
    {
    }
}

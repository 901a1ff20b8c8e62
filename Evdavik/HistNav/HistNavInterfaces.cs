/*
 * Declares what history navigation needs: a target that can be validated, entered and left with
 * hooks around each step, and a resolver that turns a name into a target.
 */
namespace HistNav
{
    public interface INavigateTarget
    {
        bool IsValid();
        void NavigateTo();
        string NavigationID { get; }
        string ShortName { get; }
        string FullName { get; }
        string ImageKey { get; }
        bool CanLeave();
        bool CanEnter();
        void BeforeEnter();
        void BeforeLeave();
        void AfterEnter();
        void AfterLeave();
    }
    public interface INodeResolver
    {
        INavigateTarget ResolveNode(string name);
    }
}

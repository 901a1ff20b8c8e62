/*
 * Supplies an object's document members as an array, as DocExtension does.
 */
namespace Evdavik.BaseData
{
    public interface IDocumentMemberProvider
    {
        IDocumentMember[] GetMember();
    }
}

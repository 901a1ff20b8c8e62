/*
 * Options page prepared with its dialog and document before activation.
 */
namespace Evdavik.BaseData
{
  public interface IOptionsPage
  {
    void PrepareActivation(IFormOptions Form,IDocument Document);
  }
}

/*
 * Source of status messages, raised through its SetStatus event.
 */
namespace Evdavik.BaseData
{
    public delegate void SetStatusHandler(StatusMessage msg);

    public interface IStatusProvider
    {
        event SetStatusHandler SetStatus;
    }

}

// Stand-in for LANTAVIA.Libraries.EventLog, another vendor's event log library that no registry serves.
// Only what the project calls: CEventTracer implements IEventLog and calls none of its members.
namespace LANTAVIA.Libraries.EventLog
{
    public interface IEventLog
    {
    }
}

/*
 * Task node whose text shows the task name and its progress as a percentage with one decimal, so
 * progress 0.4567 gives "[45.7%]". Refresh fetches the record again by its stored opaque ref.
 */
using XenAPI;

namespace Obmeno.Core.Explorer;

class TaskItem<T> : GenericPropertyItem where T : Task
{
    readonly string _ref = null;
    
    public TaskItem(Session session, T task) : base(session, "Task", $"{task.name_label} [{task.progress * 100:0.0}%]", task.name_description, task)
    {
        _ref = task.opaque_ref;
    }

    private Task TaskObject => (Task) _dataObject;

    public override void Refresh()
    {
        _dataObject = Task.get_record(_session, _ref);
    }

    public override string Value => $"{TaskObject.name_label} [{TaskObject.progress * 100:0.0}%]";
    public override bool CanRefresh() => true;
}

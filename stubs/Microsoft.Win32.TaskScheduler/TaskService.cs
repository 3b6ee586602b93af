// Stand-in for the Task Scheduler managed wrapper (namespace Microsoft.Win32.TaskScheduler), written
// from its caller in NORMENIA (FrmOpenMap.vb: CreateTaskOpenAtLogon, DeleteTask). The served
// package (TaskScheduler 2.12.2) drives the Windows Task Scheduler, which is not here: under Mono its
// TaskService constructor fails and the half-built object's finalizer then ends the process. This
// stand-in refuses the same way, in the constructor, without that finalizer, so the caller follows
// its own error path. Everything behind TaskService is plain.
using System;

namespace Microsoft.Win32.TaskScheduler
{
    public enum TaskRunLevel { LUA, Highest }

    public sealed class TaskService : IDisposable
    {
        public TaskService()
        {
            throw new NotSupportedException("The Windows Task Scheduler is not available on this system.");
        }

        public TaskFolder RootFolder { get; } = new TaskFolder();
        public TaskDefinition NewTask() => new TaskDefinition();
        public Task FindTask(string name, bool searchAllFolders) => null;
        public void Dispose() { }
    }

    public class TaskFolder
    {
        public Task RegisterTaskDefinition(string path, TaskDefinition definition) => null;
        public void DeleteTask(string name, bool exceptionOnNotExists) { }
    }

    public class Task
    {
        public string Name { get; set; }
    }

    public class TaskDefinition
    {
        public RegistrationInfo RegistrationInfo { get; } = new RegistrationInfo();
        public ItemCollection<Trigger> Triggers { get; } = new ItemCollection<Trigger>();
        public ItemCollection<Action> Actions { get; } = new ItemCollection<Action>();
        public TaskPrincipal Principal { get; } = new TaskPrincipal();
        public TaskSettings Settings { get; } = new TaskSettings();
    }

    public class ItemCollection<T> : System.Collections.Generic.List<T>
    {
        public new T Add(T item) { base.Add(item); return item; }
    }

    public class RegistrationInfo { public string Description { get; set; } }
    public class TaskPrincipal { public TaskRunLevel RunLevel { get; set; } }
    public class TaskSettings
    {
        public bool DisallowStartIfOnBatteries { get; set; }
        public bool StopIfGoingOnBatteries { get; set; }
    }

    public abstract class Trigger { }
    public class LogonTrigger : Trigger { }

    public abstract class Action { }
    public class ExecAction : Action
    {
        public ExecAction(string path, string arguments, string workingDirectory) { }
    }
}

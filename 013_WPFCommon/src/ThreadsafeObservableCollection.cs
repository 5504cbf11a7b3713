using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Threading;

namespace WPFCommon
{
    /// <summary>
    /// An ObservableCollection that view models may change from worker threads. Every change runs
    /// on the thread that created the collection (through its synchronization context, the UI
    /// thread of a window), so bound views get their change notifications there. A collection made
    /// on a thread without a context serialises the changes with a lock instead.
    /// </summary>
    public class ThreadsafeObservableCollection<T> : ObservableCollection<T>
    {
        private readonly SynchronizationContext _context = SynchronizationContext.Current;
        private readonly int _threadId = Thread.CurrentThread.ManagedThreadId;
        private readonly object _sync = new object();

        protected override void InsertItem(int index, T item)
        {
            Run(() => base.InsertItem(index, item));
        }

        protected override void RemoveItem(int index)
        {
            Run(() => base.RemoveItem(index));
        }

        protected override void SetItem(int index, T item)
        {
            Run(() => base.SetItem(index, item));
        }

        protected override void MoveItem(int oldIndex, int newIndex)
        {
            Run(() => base.MoveItem(oldIndex, newIndex));
        }

        protected override void ClearItems()
        {
            Run(() => base.ClearItems());
        }

        private void Run(System.Action change)
        {
            if (_context == null)
            {
                lock (_sync)
                {
                    change();
                }
            }
            else if (Thread.CurrentThread.ManagedThreadId == _threadId)
            {
                change();
            }
            else
            {
                // Send waits until the change is done, so the caller sees it right afterwards.
                _context.Send(state => change(), null);
            }
        }
    }
}

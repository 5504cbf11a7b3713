/*
 * Checks that a ThreadsafeObservableCollection created on one thread raises CollectionChanged on
 * that thread even when workers change it. UiThread stands in for a UI thread: a
 * SynchronizationContext that runs queued work one item at a time on its own thread. The
 * collection and its handler are made inside that thread, then fifty parallel adds and one remove
 * come from pool threads; every notification's thread is recorded and compared once the queue is
 * drained.
 */
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using WPFCommon;
using Xunit;

namespace CsTests.WPFCommonTests
{
    /// <summary>
    /// View models fill these collections from worker threads while the views listen on the UI thread.
    /// </summary>
    public class ThreadsafeObservableCollectionTests
    {
        /// <summary>A UI-like thread: runs what is sent to its context, one after the other.</summary>
        private sealed class UiThread : SynchronizationContext
        {
            private readonly BlockingCollection<System.Action> m_queue = new BlockingCollection<System.Action>();
            public readonly Thread Thread;

            public UiThread()
            {
                // The thread installs this context before draining the queue, so code run there
                // sees it as current; the loop ends only after Stop calls CompleteAdding.
                Thread = new Thread(() =>
                {
                    SetSynchronizationContext(this);
                    foreach (System.Action action in m_queue.GetConsumingEnumerable()) action();
                });
                Thread.Start();
            }

            /// <summary>
            /// Send blocks the caller until the action has run on the thread, as
            /// SynchronizationContext.Send requires; called from that thread itself it would wait
            /// forever, since nothing else drains the queue.
            /// </summary>
            public override void Send(SendOrPostCallback d, object state)
            {
                using (ManualResetEventSlim done = new ManualResetEventSlim())
                {
                    m_queue.Add(() => { d(state); done.Set(); });
                    done.Wait();
                }
            }

            public T Run<T>(System.Func<T> func)
            {
                T result = default(T);
                Send(s => result = func(), null);
                return result;
            }

            public void Stop()
            {
                m_queue.CompleteAdding();
                Thread.Join();
            }
        }

        [Fact]
        public async Task ChangesFromWorkerThreadsAreNotifiedOnTheOwnerThread()
        {
            UiThread ui = new UiThread();
            List<Thread> notifiedOn = new List<Thread>();
            // Creating the collection on the UI thread makes that thread its owner.
            ThreadsafeObservableCollection<int> items = ui.Run(() =>
            {
                ThreadsafeObservableCollection<int> c = new ThreadsafeObservableCollection<int>();
                c.CollectionChanged += (s, e) => notifiedOn.Add(Thread.CurrentThread);
                return c;
            });

            Parallel.For(0, 50, i => items.Add(i));
            await Task.Run(() => items.Remove(7));
            // Stop drains every queued notification and joins the thread before the assertions
            // read the list.
            ui.Stop();

            Assert.Equal(49, items.Count);
            Assert.DoesNotContain(7, items);
            // Fifty adds plus one remove give 51 notifications.
            Assert.Equal(51, notifiedOn.Count);
            Assert.All(notifiedOn, t => Assert.Same(ui.Thread, t));
        }
    }
}

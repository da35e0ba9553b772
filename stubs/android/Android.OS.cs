// Stands in for Android's Android.OS (Mono.Android): the saved-state bundle, the build the phone runs and its main thread's looper.
using System;
using System.Collections.Concurrent;
using System.Threading;

namespace Android.OS
{
    public class Bundle
    {
    }

    public enum BuildVersionCodes
    {
        O = 26,
        Tiramisu = 33
    }

    public static class Build
    {
        public static class VERSION
        {
            // The phone stand-in runs Android 13.
            public static BuildVersionCodes SdkInt => BuildVersionCodes.Tiramisu;
        }
    }

    // The main (UI) thread: work posted to it runs one item at a time on the thread that runs the looper, with the looper as the
    // synchronization context (so awaits inside the work come back to it), as Android's main looper runs it.
    public sealed class Looper
    {
        readonly BlockingCollection<Action> queue = new BlockingCollection<Action>();
        readonly SynchronizationContext context;
        volatile bool quitting;

        Looper()
        {
            Thread = Thread.CurrentThread;
            context = new LooperSynchronizationContext(this);
        }

        public static Looper MainLooper { get; private set; }

        public Thread Thread { get; }

        public bool IsCurrentThread => Thread.CurrentThread == Thread;

        public static void PrepareMainLooper()
        {
            MainLooper = new Looper();
        }

        public void Post(Action action)
        {
            queue.Add(action);
        }

        // Runs the posted work until none has come for the quiet period.
        public void RunUntilIdle(TimeSpan quietPeriod)
        {
            RunInContext(() =>
            {
                while (!quitting && queue.TryTake(out Action action, quietPeriod))
                {
                    action();
                }
            });
        }

        // Runs the posted work until Quit, calling onIdle each time the thread has gone quiet.
        public void Loop(Action onIdle, TimeSpan quietPeriod)
        {
            RunInContext(() =>
            {
                while (!quitting)
                {
                    RunUntilIdle(quietPeriod);
                    if (quitting)
                    {
                        break;
                    }
                    onIdle();
                    queue.Take()();
                }
            });
        }

        public void Quit()
        {
            quitting = true;
            queue.Add(() => { });
        }

        void RunInContext(Action run)
        {
            SynchronizationContext previous = SynchronizationContext.Current;
            SynchronizationContext.SetSynchronizationContext(context);
            try
            {
                run();
            }
            finally
            {
                SynchronizationContext.SetSynchronizationContext(previous);
            }
        }

        sealed class LooperSynchronizationContext : SynchronizationContext
        {
            readonly Looper looper;

            public LooperSynchronizationContext(Looper initLooper)
            {
                looper = initLooper;
            }

            public override void Post(SendOrPostCallback d, object state) => looper.Post(() => d(state));

            public override void Send(SendOrPostCallback d, object state)
            {
                if (looper.IsCurrentThread)
                {
                    d(state);
                    return;
                }
                using (ManualResetEventSlim done = new ManualResetEventSlim())
                {
                    looper.Post(() =>
                    {
                        d(state);
                        done.Set();
                    });
                    done.Wait();
                }
            }

            public override SynchronizationContext CreateCopy() => this;
        }
    }
}

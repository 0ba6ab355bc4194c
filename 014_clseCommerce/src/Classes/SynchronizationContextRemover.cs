using System;
using System.Runtime.CompilerServices;
using System.Threading;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Awaited, moves what follows off the caller's synchronization context (the screen's thread): it
    /// goes on at once when there is none, else on a pool thread with none.
    /// </summary>
    public struct SynchronizationContextRemover : INotifyCompletion
    {
        public bool IsCompleted => SynchronizationContext.Current == null;

        public void OnCompleted(Action continuation)
        {
            SynchronizationContext oAnterior = SynchronizationContext.Current;
            try
            {
                SynchronizationContext.SetSynchronizationContext(null);
                ThreadPool.QueueUserWorkItem(_ => continuation());
            }
            finally
            {
                SynchronizationContext.SetSynchronizationContext(oAnterior);
            }
        }

        public SynchronizationContextRemover GetAwaiter() => this;

        public void GetResult()
        {
        }
    }
}

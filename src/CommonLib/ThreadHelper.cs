/*
 * Runs each given delegate on a new foreground thread and returns without waiting for it.
 */
using System.Threading;
namespace CommonLib
{
    public abstract class ThreadHelper
    {
        private static Thread hThread;
        public static void AddProcedure(ThreadFun fun)
        {
            hThread = new Thread(new ThreadStart(fun));
            hThread.Start();
        }

    }
}

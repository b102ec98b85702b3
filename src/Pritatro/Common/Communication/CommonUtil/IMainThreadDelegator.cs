using System;

namespace Pritatro.Common.Communication.CommonUtil
{
    /// <summary>
    /// Interface for delegating actions to the main thread
    /// </summary>
    public interface IMainThreadDelegator
    {
        void Invoke(Action action);
    }
}

/*
 * Gdg response states, numbered 0 to 3 in declared order.
 */
namespace Pritatro.Common.Communication.CommonUtil
{
    public enum GdgResponseStates
    {
        PENDING,
        BEGUN,
        ENDED,
        FAILED
    }
}

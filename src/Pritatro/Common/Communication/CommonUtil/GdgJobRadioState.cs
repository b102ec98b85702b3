/*
 * Per-radio Gdg job stages, numbered 0 to 4 in declared order.
 */
namespace Pritatro.Common.Communication.CommonUtil
{
    public enum GdgJobRadioState
    {
        TransferNotStarted,
        TransferInProgress, 
        Transferred, 
        Completed,
        Failed,
    }
}

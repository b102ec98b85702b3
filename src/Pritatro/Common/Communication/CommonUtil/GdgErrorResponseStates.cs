/*
 * Plain enum of Gdg error response states, numbered from 0 in declared order, so inserting a
 * member shifts every later value.
 */
namespace Pritatro.Common.Communication.CommonUtil
{
    public enum GdgErrorResponseStates
    {
        AUTH_ERROR,  // Authentication Error
        FILE_CHECKSUM_ERROR,
        FILE_LOCKED,
        IMPROPER_SYNTAX,
        REQUEST_REJECTED,
        RESOURCE_BUSY,
        RESOURCE_NOT_FIRMWARE_DOWNLOAD_CAPABLE,
        RESOURCE_UNAVAILABLE,
        SERVER_INTERNAL_ERROR,
        UNKNOWN_FIRMWARE_FILE_ID,
        UNKNOWN_RESOURCE,
    }
}

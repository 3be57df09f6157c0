/*
 * Counts both OK and SERVICE_RESTORED as a healthy status.
 */
namespace ZALTETIX.Common
{
    public sealed class Tools
    {
        public static bool StatusIsOK(StatusCode status)
        {
            return (status == StatusCode.OK || status == StatusCode.SERVICE_RESTORED);
        }
    }
    
}

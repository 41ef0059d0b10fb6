/*
 * Pairs a result object with the CallbackType it came with; both are set once in the constructor
 * and cannot be changed afterwards.
 */
using SPOT.Mobile.Client.Core.Common.Enums;

namespace SPOT.Mobile.Client.Core.Managers
{
    public class CachedResult<T> where T : class
    {
        public T Result { get; private set; }

        public CallbackType CallbackType { get; private set; }

        public CachedResult(T result, CallbackType callbackType)
        {
            Result = result;
            CallbackType = callbackType;
        }
    }
}

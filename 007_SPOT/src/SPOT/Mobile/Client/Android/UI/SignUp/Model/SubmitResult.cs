using SPOT.Mobile.Client.Core.Common.Validation;

namespace SPOT.Mobile.Client.Android.UI.SignUp.Model
{
    public class SubmitResult
    {
        public SubmitResult(ModelValidationResult validateResult, bool isOffline = false)
        {
            ValidateResult = validateResult;
            State = isOffline ? SubmitResultState.Offline : validateResult.IsValid ? SubmitResultState.Valid : SubmitResultState.Invalid;
        }

        public ModelValidationResult ValidateResult { get; }

        public SubmitResultState State { get; }

        public static SubmitResult CreateValidResult()
        {
            return new SubmitResult(ModelValidationResult.CreateValidResult());
        }
    }
}

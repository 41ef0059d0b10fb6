using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace SPOT.Mobile.Client.Core.Common.Validation
{
    public abstract class ModelValidatorBase<T>
        where T : class
    {
        protected List<ValidationResult> _results;

        public ModelValidatorBase()
        {
            this._results = new List<ValidationResult>();
        }

        /// <summary>
        /// Internal method to process the validation results.
        /// </summary>
        /// <param name="model">
        /// The model.
        /// </param>
        protected void ValidateModel(T model)
        {
            this._results.Clear();
            var vc = new ValidationContext(model);
            Validator.TryValidateObject(model, vc, this._results, true);
        }

        /// <summary>
        /// Internal method to process the validation results.
        /// </summary>
        /// <param name="subModel">
        /// The model.
        /// </param>
        protected List<ValidationResult> ValidateSubModel(object subModel)
        {
            var subResults = new List<ValidationResult>();
            var vc = new ValidationContext(subModel);
            Validator.TryValidateObject(subModel, vc, subResults, true);
            return subResults;
        }

        /// <summary>
        /// Adds an error message to the set of errors for a given key.
        /// </summary>
        /// <param name="key">The error key.</param>
        /// <param name="error">The error message.</param>
        protected void AddModelError(string key, string error)
        {
            this._results.Add(new ValidationResult(error, new [] { key }));
        }
    }
}

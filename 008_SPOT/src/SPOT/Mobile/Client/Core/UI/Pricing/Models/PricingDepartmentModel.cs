using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.UI.Pricing.Models
{
    public class PricingDepartmentModel
    {
        /// <summary>
        /// Department name.
        /// </summary>
        public string Department { get; set; }

        /// <summary>
        /// Items in the department.
        /// </summary>
        public List<PricingItemModel> Items { get; set; }

        /// <summary>
        /// PricingDepartmentModel.
        /// </summary>
        /// <param name="department">Department name.</param>
        /// <param name="items">List of PricingItemModel.</param>
        public PricingDepartmentModel(string department, List<PricingItemModel> items)
        {
            Department = department;
            Items = items;
        }
    }
}

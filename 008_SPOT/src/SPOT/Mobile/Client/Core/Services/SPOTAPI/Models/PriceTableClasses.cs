/*
 * Request and response shapes for fetching a price table. The request names the table and may
 * narrow it by route and account node. The response is a list of departments, and each department
 * holds items with a base price and five lettered price columns.
 */
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetPriceTableArgs
    {
        public string PriceTableName { get; set; }

        public string RouteId { get; set; }

        public string SPAccountNodeId { get; set; }

        public GetPriceTableArgs()
        { }

        /// <summary>
        /// Leaves RouteId and SPAccountNodeId null, so the request carries only the table name.
        /// </summary>
        public GetPriceTableArgs(string priceTableName)
        {
            PriceTableName = priceTableName;
        }

        /// <summary>
        /// Sets all three values in one call. Any of them can still be null if the caller passes
        /// null.
        /// </summary>
        public GetPriceTableArgs(string priceTableName, string routeId, string spAccountNodeId)
        {
            PriceTableName = priceTableName;
            RouteId = routeId;
            SPAccountNodeId = spAccountNodeId;
        }
    }

    public class GetPriceTableReturnObject : List<GetPriceTableReturnObjectDepartment>, ISPOTAPIReturnObject
    { }

    /// <summary>
    /// The price table for the specified department and subservice
    /// </summary>
    public class GetPriceTableReturnObjectDepartment
    {
        public string Department { get; set; }

        public List<GetPriceTableReturnObjectItem> Items { get; set; }
    }

    /// <summary>
    /// The SubService Item and Price
    /// </summary>
    public class GetPriceTableReturnObjectItem
    {
        public string Item { get; set; }

        /// <summary>
        /// All six prices are decimals, unlike the string amounts on invoices. Nothing here relates
        /// Price to PriceA through PriceE.
        /// </summary>
        public decimal Price { get; set; }

        public decimal PriceA { get; set; }

        public decimal PriceB { get; set; }

        public decimal PriceC { get; set; }

        public decimal PriceD { get; set; }

        public decimal PriceE { get; set; }
    }
}

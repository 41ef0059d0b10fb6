/*
 * Fetches order, invoice and store data, mostly through the cached API manager and sometimes
 * straight from the API client, and hands each result to a caller-supplied callback instead of
 * returning it. Most methods build request arguments for a date window running from _startDate to
 * the current UTC time and pass a cache policy. Each result the manager delivers carries a
 * CallbackType. Each method keeps the results in a local list, and a local process function looks
 * up the result for the arriving type and forwards it. The caller's handler can therefore run once
 * for each result the manager delivers, not just once per call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using AutoMapper;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Managers;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Order;

namespace SPOT.Mobile.Client.Core.Services
{
    public class OrderService
    {
        private readonly ILog _log;
        private readonly SPOTAPIClient _client;
        private readonly CachedSPOTAPIManager _cachedApi;

        /// <summary>
        /// The slashes are quoted, so they stay literal '/' characters instead of becoming the
        /// current culture's date separator.
        /// </summary>
        private const string DateTimeFormat = "MM'/'dd'/'yyyy";
        /// <summary>
        /// Computed once when the service is constructed, so the window start stays fixed while
        /// each end date is read at call time. A service kept alive for weeks therefore asks for a
        /// window longer than three months.
        /// </summary>
        private readonly DateTime _startDate = DateTime.UtcNow.AddMonths(-3);

        public OrderService(CachedSPOTAPIManager cachedApi, SPOTAPIClient client, ILog log)
        {
            _cachedApi = cachedApi;
            _client = client;
            _log = log;
        }

        /// <summary>
        /// Sends the invoice-list and ready-orders-summary requests together and calls
        /// completionHandler only when both results with the same CallbackType exist. For example,
        /// if a cached invoice list arrives first, process finds no cached summary and does
        /// nothing. When the cached summary arrives, both are found and the handler runs with them.
        /// </summary>
        public async Task GetOrdersAsync(InvoiceFilterType invoiceFilterType, Action<List<OrderByStore>, GetReadyOrdersSummaryResponse> completionHandler)
        {
            var getInvoiceListResponses = new List<CachedResult<GetInvoiceListReturnObject>>();   
            var getReadyOrdersSummaryResponses = new List<CachedResult<GetReadyOrdersSummaryResponse>>();

            // Runs after every arrival from either request. Because it looks for a matching pair,
            // whichever of the two results arrives second triggers the callback for that
            // CallbackType.
            void process(CallbackType t)
            {
                var invoiceListResponse = getInvoiceListResponses.FirstOrDefault(x => x.CallbackType == t);
                var readyOrdersSummaryResponse = getReadyOrdersSummaryResponses.FirstOrDefault(x => x.CallbackType == t);

                if (invoiceListResponse != null && readyOrdersSummaryResponse != null)
                {
                    var orderByStores = GetOrderByStores(invoiceListResponse.Result);

                    completionHandler?.Invoke(orderByStores, readyOrdersSummaryResponse.Result);
                }

            }

            var getInvoiceListArgs = new GetInvoiceListArgs
            {
                FilterTypeID = (int)invoiceFilterType,
                StartDate = _startDate.ToUniversalTime().ToString(DateTimeFormat),
                EndDate = DateTime.UtcNow.ToUniversalTime().ToString(DateTimeFormat)
            };

            // Uses the fixed service type "C" with the same date window as the invoice request.
            var getReadyOrdersSummaryParams = new GetReadyOrdersSummaryParams
            {
                ServiceType = "C",
                StartDate = _startDate.ToUniversalTime().ToString(DateTimeFormat),
                EndDate = DateTime.UtcNow.ToUniversalTime().ToString(DateTimeFormat)
            };

            // Both manager calls run concurrently. The returned task completes after both finish,
            // and the callbacks may already have fired by then.
            await Task.WhenAll(_cachedApi.GetInvoiceList(getInvoiceListArgs, r =>
            {
                getInvoiceListResponses.Add(r);

                process(r.CallbackType);

            }, CachePolicy.CachedAndActualData), _cachedApi.GetReadyOrdersSummary(getReadyOrdersSummaryParams, r =>
                {
                    getReadyOrdersSummaryResponses.Add(r);

                    process(r.CallbackType);

                }, CachePolicy.CachedAndActualData));
        }

        /// <summary>
        /// Uses the window from the construction-time _startDate to now.
        /// </summary>
        public Task GetOrderByStoresAsync(InvoiceFilterType invoiceFilterType, Action<List<OrderByStore>> completionHandler)
        {
            return GetOrderByStoresAsync(invoiceFilterType, _startDate, completionHandler);
        }

        /// <summary>
        /// Uses the caller's start date and the current UTC time as the end.
        /// </summary>
        public Task GetOrderByStoresAsync(InvoiceFilterType invoiceFilterType, DateTime startDate, Action<List<OrderByStore>> completionHandler)
        {
            return GetOrderByStoresAsync(invoiceFilterType, startDate, DateTime.UtcNow, completionHandler);
        }

        /// <summary>
        /// Same per-CallbackType pattern with a single request, so every delivered invoice list is
        /// grouped by store and forwarded on its own.
        /// </summary>
        private async Task GetOrderByStoresAsync(InvoiceFilterType invoiceFilterType, DateTime startDate, DateTime endDate, Action<List<OrderByStore>> completionHandler)
        {
            var responses = new List<CachedResult<GetInvoiceListReturnObject>>();

            void process(CallbackType t)
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);

                if (response != null)
                {
                    var orderByStores = GetOrderByStores(response.Result);

                    completionHandler?.Invoke(orderByStores);
                }
            }

            var getInvoiceListArgs = new GetInvoiceListArgs
            {
                FilterTypeID = (int)invoiceFilterType,
                StartDate = startDate.ToUniversalTime().ToString(DateTimeFormat),
                EndDate = endDate.ToUniversalTime().ToString(DateTimeFormat)
            };

            await Task.WhenAll(_cachedApi.GetInvoiceList(getInvoiceListArgs, r =>
            {
                responses.Add(r);

                process(r.CallbackType);

            }, CachePolicy.CachedAndActualData));

        }

        /// <summary>
        /// Maps the invoice response to OrderItem objects through the static AutoMapper Mapper and
        /// groups them into one OrderByStore per distinct SPAccountNodeName. A null mapping result
        /// is treated as an empty list, which gives an empty store list. For example, items named
        /// A, B, A become two entries, with A holding two items.
        /// </summary>
        private List<OrderByStore> GetOrderByStores(GetInvoiceListReturnObject getInvoicesResponse)
        {
            var orderByStores = new List<OrderByStore>();

            var orderItems = Mapper.Map<List<OrderItem>>(getInvoicesResponse) ?? new List<OrderItem>();

            var orderGroups = orderItems.GroupBy(r => r.SPAccountNodeName);

            foreach (var orderGroup in orderGroups)
            {
                // Every item in a group shares the key, so this returns the group's first item.
                // StoreID comes from that item, so items with the same name but different IDs end
                // up under the first item's ID.
                var orderItem = orderGroup.FirstOrDefault(r => r.SPAccountNodeName == orderGroup.Key);

                var orderByStore = new OrderByStore
                {
                    Name = orderItem.SPAccountNodeName,
                    StoreID = orderItem.SPAccountNodeID,
                    OrderItems = orderGroup.ToList()
                };

                orderByStores.Add(orderByStore);
            }

            return orderByStores;
        }

        /// <summary>
        /// Forwards each delivered store list unchanged, once per CallbackType result.
        /// </summary>
        public async Task GetStores(Action<GetStoreListReturnObject> completionHandler)
        {
            var responses = new List<CachedResult<GetStoreListReturnObject>>();

            void process(CallbackType t)
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);

                if (response != null)
                {
                    completionHandler?.Invoke(response.Result);
                }
            }

            await _cachedApi.GetStores(r =>
            {
                responses.Add(r);

                process(r.CallbackType);

            }, CachePolicy.CachedAndActualData);
        }

        /// <summary>
        /// Calls the API client directly without the cache, so the handler runs exactly once with
        /// the fetched details.
        /// </summary>
        public async Task GetOrderDetails(Guid invoiceId, Action<GetInvoiceDetailsReturnObject> handler)
        {
            var response = await _client.GetInvoiceDetails(invoiceId);

            handler?.Invoke(response);
        }

        /// <summary>
        /// Requests invoices with the Processing filter. The caller can override the cache policy,
        /// which the other list methods fix to CachedAndActualData.
        /// </summary>
        public async Task GetInProcessOrders(Action<GetInvoiceListReturnObject> handler,
            CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
        {
            var args = new GetInvoiceListArgs
            {
                FilterTypeID = (int)InvoiceFilterType.Processing,
                StartDate = _startDate.ToUniversalTime().ToString(DateTimeFormat),
                EndDate = DateTime.UtcNow.ToUniversalTime().ToString(DateTimeFormat)
            };

            var responses = new List<CachedResult<GetInvoiceListReturnObject>>();

            void process(CallbackType t)
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);

                if (response != null)
                {
                    handler?.Invoke(response.Result);
                }
            }

            await Task.WhenAll(_cachedApi.GetInvoiceList(args, r =>
            {
                responses.Add(r);

                process(r.CallbackType);

            }, cachePolicy));
        }

        /// <summary>
        /// Reports the distinct store IDs that have ReadyDelivery invoices, optionally limited to
        /// one service type.
        /// </summary>
        public async Task GetReadyOrdersStoreIds(InvoiceServiceType? serviceType, Action<List<Guid>> handler)
        {
            var args = new GetInvoiceListArgs
            {
                FilterTypeID = (int)InvoiceFilterType.ReadyDelivery,
                StartDate = _startDate.ToUniversalTime().ToString(DateTimeFormat),
                EndDate = DateTime.UtcNow.ToUniversalTime().ToString(DateTimeFormat)
            };

            var responses = new List<CachedResult<GetInvoiceListReturnObject>>();

            void process(CallbackType t)
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);

                if (response != null)
                {
                    var invoices = response.Result.ToArray();

                    if (serviceType.HasValue)
                    {
                        // The enum value is cast to char and compared case-insensitively with the
                        // invoice's ServiceType string. For example, a member whose numeric value
                        // is 67 becomes "C" and also matches "c".
                        invoices = invoices.Where(o => string.Compare(o.ServiceType, ((char)serviceType.Value).ToString(), true) == 0).ToArray();
                    }

                    // Empty Guids are dropped and duplicates removed, so each store appears once,
                    // in first-seen order.
                    var storeIds = invoices.Select(x => x.SPAccountNodeID).Where(x => x != Guid.Empty).Distinct().ToList();

                    handler?.Invoke(storeIds);
                }
            }

            await Task.WhenAll(_cachedApi.GetInvoiceList(args, r =>
            {
                responses.Add(r);

                process(r.CallbackType);

            }, CachePolicy.CachedAndActualData));
        }

        /// <summary>
        /// Same summary request as in GetOrdersAsync, but delivered alone, with a selectable cache
        /// policy.
        /// </summary>
        public async Task GetReadyOrdersSummary(Action<GetReadyOrdersSummaryResponse> handler,
            CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
        {
            var args = new GetReadyOrdersSummaryParams
            {
                ServiceType = "C",
                StartDate = _startDate.ToUniversalTime().ToString(DateTimeFormat),
                EndDate = DateTime.UtcNow.ToUniversalTime().ToString(DateTimeFormat)
            };

            var responses = new List<CachedResult<GetReadyOrdersSummaryResponse>>();

            void process(CallbackType t)
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);

                if (response != null)
                {
                    handler?.Invoke(response.Result);
                }
            }

            await _cachedApi.GetReadyOrdersSummary(args, r =>
            {
                responses.Add(r);

                process(r.CallbackType);

            }, cachePolicy);
        }

        /// <summary>
        /// Builds count, piece and balance totals for one store's ReadyDelivery invoices,
        /// optionally narrowed by service type. The totals are recalculated for each delivered
        /// result.
        /// </summary>
        public async Task GetSummaryInfoForReadyOrdersByStore(Guid storeId, InvoiceServiceType? serviceType, Action<ReadyOrdersSummaryInfo> handler,
            CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
        {
            var args = new GetInvoiceListArgs
            {
                FilterTypeID = (int)InvoiceFilterType.ReadyDelivery,
                StartDate = _startDate.ToUniversalTime().ToString(DateTimeFormat),
                EndDate = DateTime.UtcNow.ToUniversalTime().ToString(DateTimeFormat)
            };

            var responses = new List<CachedResult<GetInvoiceListReturnObject>>();

            void processRespose(CallbackType t)
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);

                if (response != null)
                {
                    // Filters by store first, so the service-type filter below only sees this
                    // store's invoices.
                    var invoices = response.Result.Where(i => i.SPAccountNodeID == storeId).ToArray();

                    if (serviceType.HasValue)
                    {
                        invoices = invoices.Where(o => string.Compare(o.ServiceType, ((char)serviceType.Value).ToString(), true) == 0).ToArray();
                    }

                    var summaryInfo = new ReadyOrdersSummaryInfo
                    {
                        OrdersCount = invoices.Length,
                        TotalPieceCount = invoices.Sum(x => (int?)x.PieceCount) ?? 0,
                        TotalBalance = invoices.Sum(x => decimal.TryParse(x.Balance, out decimal value) ? value : decimal.Zero)
                    };

                    handler?.Invoke(summaryInfo);
                }
            }

            await Task.WhenAll(_cachedApi.GetInvoiceList(args, r =>
            {
                responses.Add(r);

                processRespose(r.CallbackType);

            }, cachePolicy));
        }

        /// <summary>
        /// Sends the schedule-delivery check straight to the API client and passes the single
        /// response to the handler.
        /// </summary>
        public async Task CheckScheduleDelivery(CheckScheduleDeliveryParams args, Action<CheckScheduleDeliveryReturnObject> handler)
        {
            var response = await _client.CheckScheduleDelivery(args);

            handler?.Invoke(response);
        }
    }
}

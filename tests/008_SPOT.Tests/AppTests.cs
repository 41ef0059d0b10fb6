using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using AutoMapper;
using Plugin.Geolocator;
using Plugin.Geolocator.Abstractions;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Data;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Xunit;

namespace SPOT.Mobile.Client.Core.Tests
{
    [Collection(AppCollection.Name)]
    public class AppTests
    {
        private readonly AppFixture _f;

        public AppTests(AppFixture fixture)
        {
            _f = fixture;
        }

        [Fact]
        public void GetAppAsync_initialises_clients_db_and_mappers()
        {
            Assert.Equal(ResultStatus.OK, _f.Start.Status);
            var app = _f.App;
            app.InitializeAPIClients();

            // buildinfo.json's API URL, with the q path added
            Assert.Equal("http://127.0.0.1:5099/q", app.SPOTAPIClient.QRequestAPIURL);
            Assert.Equal(app.BuildInfo.SecurityID.ToString(), app.SPOTAPIClient.SecurityID);
            Assert.Equal("Android VELRENIA 3.0", app.SPOTAPIClient.UserAgent);
            Assert.Equal(_f.Settings.System.CreditCard.ClearentAPIRootURL.Value, app.ClearentAPIClient.APIRootURL);
            Assert.Equal("http://127.0.0.1:5099", _f.Settings.System.CreditCard.ClearentAPIRootURL.Value);
            Assert.NotNull(app.SPOTAPIManager);
            Assert.NotNull(app.Services.Address);
            Assert.NotNull(app.Services.Customer);
            Assert.NotNull(app.Services.Location);

            // default masks, so the phone and postal code checks have something to match
            Assert.NotEmpty(_f.Settings.System.Locality.PhoneMasks.Items);
            Assert.NotEmpty(_f.Settings.System.Locality.PostalCodeMasks.Items);

            Mapper.AssertConfigurationIsValid();
            Assert.Equal(1, _f.App.SQLiteDBConnectionProvider.GetConnection().ExecuteScalar<int>(
                "SELECT COUNT(*) FROM sqlite_master WHERE name = ?", "SessionStorage"));
        }

        [Fact]
        public async Task Cached_customer_comes_back_through_the_maps()
        {
            var customer = new GetCustomerReturnObject
            {
                AccountNodeID = Guid.NewGuid(),
                RouteID = Guid.NewGuid(),
                CustomerKey = "K100",
                FirstName = "Ann",
                Birthdate = new DateTime(1990, 5, 17),
                CashCreditBalance = 12.5m,
                PrimaryAddress = new GetCustomerReturnObject_Address { Address1 = "1 Main St", City = "Springfield", State = "IL", Zip = "62701" },
                PrimaryGeoLocation = new GetCustomerReturnObject_GeoLocation { Latitude = 39.8, Longitude = -89.6 },
                Phones = new List<GetCustomerReturnObject_Phone> { new GetCustomerReturnObject_Phone { Number = "5551234567", PhoneType = "Mobile" } },
                CustomFields = new List<GetCustomerReturnObject_CustomField> { new GetCustomerReturnObject_CustomField { FieldName = "a", FieldValue = "b" } },
                CustomerRouteInfo = new GetCustomerReturnObject_CustomerRouteInfo { PickupType = 1, PickupCity = "Springfield" }
            };
            _f.DB.KeyValuePairs.Put(RecordKeys.CachedGetCustomer, Mapper.Map<CachedGetCustomer>(customer));

            GetCustomerReturnObject cached = null;
            await _f.App.SPOTAPIManager.GetCustomer(false, r => cached = r.Result, CachePolicy.OnlyCachedData);

            Assert.Equal(customer.AccountNodeID, cached.AccountNodeID);
            Assert.Equal(customer.RouteID, cached.RouteID);
            Assert.Equal(customer.Birthdate, cached.Birthdate);
            Assert.Equal(12.5m, cached.CashCreditBalance);
            Assert.Equal("Springfield", cached.PrimaryAddress.City);
            Assert.Equal(-89.6, cached.PrimaryGeoLocation.Longitude);
            Assert.Equal("5551234567", cached.Phones.Single().Number);
            Assert.Null(cached.CustomFields);
            Assert.Equal("Springfield", cached.CustomerRouteInfo.PickupCity);
            Assert.Equal("K100", _f.App.Services.Customer.GetCustomerLexicalKey());

            var profile = Mapper.Map<UI.Profile.Models.ProfileModel>(cached);
            Assert.Equal(customer.AccountNodeID, profile.AccountNodeID);
            Assert.Equal(1, profile.RouteInfo.PickupType);
        }

        [Fact]
        public void Key_value_cache_keeps_json_records_and_reports_bad_ones()
        {
            var kv = _f.DB.KeyValuePairs;
            kv.Put("test-states", new List<CachedGetStatesItem> { new CachedGetStatesItem { Key = "IL", Name = "Illinois" } });
            var states = kv.Get<List<CachedGetStatesItem>>("test-states");
            Assert.True(states.HasValue);
            Assert.Equal("Illinois", states.Value.Single().Name);

            Assert.False(kv.Get<CachedGetStatesItem>("test-missing").HasValue);

            _f.App.SQLiteDBConnectionProvider.GetConnection().InsertOrReplace(new Data.Entities.KeyValuePair { Key = "test-bad", StringValue = "{not json" });
            var bad = kv.Get<CachedGetStatesItem>("test-bad");
            Assert.False(bad.HasValue);
            Assert.True(bad.JSONInvalid);
            Assert.NotNull(bad.Exception);

            kv.DeleteKey("test-states");
            Assert.False(kv.Get<List<CachedGetStatesItem>>("test-states").HasValue);

            // the metastore cache survives a cache clear, everything else goes
            var metaStore = _f.App.Services.MetaStore;
            metaStore.SaveMetastoreCache(new MetaStoreCache { ContainerAppInstanceLexicalKey = "C1" });
            kv.Put(RecordKeys.CachedGetStores, new List<CachedGetStoresItem>());
            _f.App.SPOTAPIManager.ClearCache();
            Assert.Equal("C1", metaStore.GetMetastoreCache().ContainerAppInstanceLexicalKey);
            Assert.False(kv.Get<List<CachedGetStoresItem>>(RecordKeys.CachedGetStores).HasValue);
            Assert.False(kv.Get<CachedGetStatesItem>("test-bad").HasValue);
            metaStore.ClearMetastoreCache();
            Assert.Null(metaStore.GetMetastoreCache().ContainerAppInstanceLexicalKey);
        }

        [Fact]
        public async Task Session_and_local_storage_are_single_rows()
        {
            var db = _f.DB;
            db.SessionStorage.Save(new SessionStorage { SessionID = "S1", CustomerID = "C1", CustomerStoreID = Guid.Empty.ToString() });
            db.SessionStorage.Save(new SessionStorage { SessionID = "S2", CustomerID = "C2" });
            Assert.Equal("S2", db.SessionStorage.GetSessionOrNull().SessionID);
            Assert.Equal("C2", _f.App.Services.Customer.GetCustomerID());
            Assert.Equal(1, _f.App.SQLiteDBConnectionProvider.GetConnection().Table<SessionStorage>().Count());
            db.SessionStorage.ClearAllCachedData();
            Assert.Null(db.SessionStorage.GetSessionOrNull());
            Assert.Null(_f.App.Services.Customer.GetCustomerID());

            // the last known location is kept as JSON in its blob column, and local storage shows it though read before
            var storage = _f.App.Services.Storage;
            storage.GetLocalStorage();
            ((GeolocatorImplementation)CrossGeolocator.Current).Position = new Position(51.5, -0.12);
            GeoLocation current = null;
            await _f.App.Services.Location.GetCurrentLocation(l => current = l);
            Assert.Equal(51.5, current.Latitude);
            var stored = new LocationService(db, _f.App.Logger).GetStoredLastKnownLocation();
            Assert.Equal(-0.12, stored.Longitude);
            Assert.Contains("51.5", db.LocalStorage.GetOrNull(0).LastKnownLocationBlob);

            var local = storage.GetLocalStorage();
            Assert.Equal(51.5, local.LastKnownLocation.Latitude);
            local.RememberMe = true;
            local.EmailAddress = "ann@example.com";
            storage.SaveLocalStorage(local);
            Assert.True(storage.GetLocalStorage().RememberMe);
            storage.ClearLocalStorage();
            Assert.False(storage.GetLocalStorage().HasCredentials());
        }

        [Fact]
        public async Task Coupon_tables_keep_coupons_and_images()
        {
            var db = _f.DB;
            var id = Guid.NewGuid();
            db.CachedGetCoupons.ClearAllCachedData();
            db.CachedGetCoupons.SaveWithChildren(new CachedGetCouponsItem { ID = id, Name = "10% off", DisplayImageVersionKey = "v1" });
            db.CachedGetRedeemedCoupons.SaveWithChildren(new CachedGetRedeemedCouponsItem { ID = id, Name = "used" });

            GetCouponsListReturnObject coupons = null;
            await _f.App.Services.Coupon.GetCoupons(new GetCouponsArgs(), r => coupons = r, CachePolicy.OnlyCachedData);
            Assert.Equal("10% off", coupons.Single().Name);
            GetRedeemedCouponsListReturnObject redeemed = null;
            await _f.App.Services.Coupon.GetRedeemedCoupons(r => redeemed = r, CachePolicy.OnlyCachedData);
            Assert.Equal("used", redeemed.Single().Name);

            var args = new GetCouponImageArgs { CouponInstanceID = id };
            db.CachedGetCouponImage.SetCouponImage(args, new GetCouponImageReturnObject { ImageBase64 = "AAAA" });
            db.CachedGetCouponImage.SetCouponImage(args, new GetCouponImageReturnObject { ImageBase64 = "BBBB" });
            GetCouponImageReturnObject image = null;
            await _f.App.Services.Coupon.GetCouponImage(args, r => image = r, CachePolicy.OnlyCachedData);
            Assert.Equal("BBBB", image.ImageBase64);
            db.CachedGetCouponImage.ClearCouponImage(args);
            Assert.Null(db.CachedGetCouponImage.GetCouponImage(args));

            _f.App.SPOTAPIManager.ClearCache();
            Assert.Empty(db.CachedGetCoupons.GetAllWithChildren());
            Assert.Empty(db.CachedGetRedeemedCoupons.GetAllWithChildren());
        }
    }
}

using System;
using System.Linq;
using System.Text.Json.Nodes;
using Android.App;
using Android.Content;
using Android.Gms.Maps;
using Android.Views;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerInstruction;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder;
using SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    // Steps of the locker and loyalty tests: Jane logged in (DeviceFixture.LogIn), then a screen opened over home.
    internal static class JaneSteps
    {
        public static void OpenAsJane<T>(this DeviceFixture f) where T : Activity
        {
            f.LogIn("jane@example.test", "Secret123");
            f.Device.Run(() => f.Device.Top.StartActivity(new Intent(f.Device.Top, typeof(T))));
            f.Device.Settle();
        }

        public static JsonNode Locker(this DeviceFixture f, string key) =>
            f.Server.Data["LockerBanks"].AsArray().SelectMany(b => b["Lockers"].AsArray()).Single(u => (string)u["GlobalNodeKey"] == key);
    }

    [Collection(DeviceCollection.Name)]
    public class LockerTests
    {
        private readonly DeviceFixture _fixture;

        public LockerTests(DeviceFixture fixture)
        {
            _fixture = fixture;
        }

        private AndroidDevice.Device Device => _fixture.Device;

        [Fact]
        public void DropOff_ScannedLockerWithInstructions_IsPlaced() => _fixture.Restoring(() =>
        {
            _fixture.OpenAsJane<LockerOrderActivity>();
            Device.Tap("dialogInstructions_ok");
            Device.Tap("barcodeLayout");
            Device.Answer("scan", "LB-STATION-02");

            Assert.IsType<LockerInstructionActivity>(Device.Top);
            Assert.Equal("1 Station Sq, Springfield, IL 62701", _fixture.Text("bankAddress"));
            Assert.Equal("Locker ID: L02", _fixture.Text("genericLabel"));
            Device.Type("etComment", "Two bags");
            Device.Tap("btnNext");
            Device.Tap("dialog_active_button");

            Assert.Equal("Thank you", _fixture.Text("dialog_title"));
            var order = _fixture.Server.Data["LockerOrders"].AsArray().Last();
            Assert.Equal(("L02", "Two bags"), ((string)order["LockerKey"], (string)order["Comments"]));
            Assert.True((bool)_fixture.Locker("LB-STATION-02")["Occupied"]);
        });

        [Fact]
        public void DropOff_BankTappedOnTheMapNearby_OffersItsLockers()
        {
            _fixture.OpenAsJane<LockerOrderActivity>();
            Device.Tap("dialogInstructions_ok");
            Device.Location = (39.80, -89.65);
            try
            {
                Device.Tap("btnSearchLocker");
            }
            finally
            {
                Device.Location = null;
            }

            var map = (((ViewGroup)Device.Find("mainmap")).GetChildAt(0) as MapView).Map;
            Device.Run(() => map.TapMarker(map.Markers.Single(m => m.Visible && m.Title == "Library Lockers")));
            Device.Settle();
            Device.Tap("btnSelect", 0);
            Device.Tap("btnSelectLocker");

            Assert.IsType<LockerSelectUnitActivity>(Device.Top);
            Assert.Equal("Library Lockers", _fixture.Text("tvName"));
            Assert.Equal("K02", _fixture.Text("tvName", 2));
        }

        [Fact]
        public void DropOff_TypedBarcode_UnknownOneAndOccupiedLockerRefused() => _fixture.Restoring(() =>
        {
            // a recent bank without coordinates is listed all the same
            _fixture.Server.Data["LockerBanks"][0]["Location"] = null;
            _fixture.OpenAsJane<LockerOrderActivity>();
            Device.Tap("dialogInstructions_ok");
            Assert.Equal("Station Lockers", _fixture.Text("tvName"));
            Device.Tap("barcodeLayout");
            Device.Tap("manualEntryButtonView");
            Device.Type("etBarcode", "NOPE-2");
            Device.Done("etBarcode");

            // Looked for among the customer's banks, an unknown barcode is no free locker.
            Assert.Equal("This locker is occupied. Please choose another one.", _fixture.Text("dialog_text"));
            Device.Tap("dialog_active_button");
            Device.Type("etBarcode", "LB-STATION-01");
            Device.Done("etBarcode");
            Device.Tap("btnNext");
            Device.Tap("dialog_active_button");

            // The server knows the locker holds an order already: its refusal is shown.
            Assert.StartsWith("Locker is occupied", _fixture.Text("dialog_text"));
            Assert.IsType<LockerInstructionActivity>(Device.Top);
        });

        [Fact]
        public void LockerId_ListsTheOrdersInLockersWithTheirPins()
        {
            _fixture.OpenAsJane<UI.LockerDrop.LockerIdActivity>();

            Assert.Equal("Locker Number: L01", _fixture.Text("tvLockerOrderLocker"));
            Assert.Equal("Locker PIN: 8802", _fixture.Text("tvLockerOrderPin", 1));
        }
    }
}

using System;
using System.IO;
using System.Threading.Tasks;
using Xunit;

namespace SPOT.App.Core.Tests
{
    public class DBTests
    {
        static DB NewDB() => new DB(Path.Combine(Path.GetTempPath(), "spotcore-" + Guid.NewGuid().ToString("N") + ".db3"));

        [Fact]
        public async Task Values_AreInsertedReplacedReadAndCleared()
        {
            var db = NewDB();
            Assert.Equal(DBResultStatus.NotFound, db.GetValue("LastRunDate").Status);

            Assert.Equal(DBResultStatus.OK, (await db.SetValueAsync("LastRunDate", "one")).Status);
            Assert.Equal(DBResultStatus.OK, (await db.SetValueAsync("LastRunDate", "two")).Status);
            Assert.Equal("two", db.GetValue("LastRunDate").Result);

            await db.SetValueAsync("LastLoginInfo", new LoginInfo { AccountKey = "ACME", LoginPin = "1234" });
            var info = db.GetValue<LoginInfo>("LastLoginInfo");
            Assert.Equal(DBResultStatus.Success, info.Status);
            Assert.Equal("1234", info.Result.LoginPin);

            Assert.Equal(DBResultStatus.OK, db.ClearValue("LastRunDate").Status);
            Assert.Equal(DBResultStatus.NotFound, db.GetValue("LastRunDate").Status);
            Assert.Equal(DBResultStatus.OK, db.GetValue("LastLoginInfo").Status);

            Assert.Equal(DBResultStatus.OK, db.ClearAllValues().Status);
            Assert.Equal(DBResultStatus.NotFound, db.GetValue("LastLoginInfo").Status);
        }

        [Fact]
        public async Task Values_SavedAgainAfterAClear_AreKept()
        {
            var db = NewDB();
            await db.SetValueAsync("LastRunDate", "one");
            db.ClearValue("LastRunDate");
            await db.SetValueAsync("LastRunDate", "two");
            Assert.Equal(DBResultStatus.OK, (await db.SetValueAsync("LastRunDate", "three")).Status);
            db.ClearAllValues();
            await db.SetValueAsync("LastRunDate", "four");
            Assert.Equal(DBResultStatus.OK, (await db.SetValueAsync("LastRunDate", "five")).Status);
            Assert.Equal("five", db.GetValue("LastRunDate").Result);
        }

        [Fact]
        public async Task ErrorPaths_GiveTheErrorStatus()
        {
            var db = NewDB();
            await db.SetValueAsync("UserSettings", "{broken");
            var typed = db.GetValue<UserSettings>("UserSettings");
            Assert.Equal(DBResultStatus.Error, typed.Status);
            Assert.NotNull(typed.Exception);

            Assert.Equal(DBResultStatus.Exception, db.ExecuteSQLNonQuery("DELETE FROM NoSuchTable").Status);

            var unwritable = new DB(Path.Combine(Path.GetTempPath(), "spotcore-missing-" + Guid.NewGuid().ToString("N"), "x.db3"));
            Assert.Equal(DBResultStatus.Exception, unwritable.GetValue("StoreList").Status);
            Assert.Equal(DBResultStatus.Exception, (await unwritable.SetValueAsync("StoreList", "x")).Status);
        }
    }
}
